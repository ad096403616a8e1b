' Keeps per-column display settings for a C1FlexGrid, keyed by column name, and applies some of
' them to the grid it was built with. ColAction is the single store. Each read-only view (grouped,
' hidden, sorted, formatted and so on) filters it into a fresh list on every access. The grid
' constructor styles the grid's total rows and hooks AfterDataRefresh, so hiding and formatting
' run after each refresh. GroupColumnOrder is kept in step with the GroupBy flags by the indexer
' setter, addColumn and GroupsChanged.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
<Serializable()>
Public Class clGRidActions

    Public Function CloneMe() As clGRidActions
        ' Makes a copy by serializing to XML text and deserializing into a new instance. Only
        ' state that the serializer writes out reaches the copy.
        Return GenericXmlSerializer.DeserializeObject(Of clGRidActions)(GenericXmlSerializer.SerializeObject(Me))
    End Function

    ''' <summary>
    ''' Set to True by the parameterless constructor.
    ''' </summary>
    Public ShowGrandTotal As Boolean

    ''' <summary>
    ''' Public backing field. Writing it directly changes the flag but, unlike the property, leaves
    ''' the grid's SubtotalPosition as it was.
    ''' </summary>
    Public mShowTotalsAtTop As Boolean
    ''' <summary>
    ''' Stores the flag and, when a grid is attached, moves its subtotal rows above or below the
    ''' data to match.
    ''' </summary>
    Public Property ShowTotalsAtTop() As Boolean
        Get
            Return mShowTotalsAtTop
        End Get
        Set(ByVal value As Boolean)
            mShowTotalsAtTop = value
            ' ForGrid is assigned only by the grid constructor, so instances made with New() just
            ' store the flag.
            If ForGrid Is Nothing = False Then
                If mShowTotalsAtTop = True Then


                    ForGrid.SubtotalPosition = SubtotalPositionEnum.AboveData

                Else

                    ForGrid.SubtotalPosition = SubtotalPositionEnum.BelowData
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The grid that SetupStyles, HideColumns and FormatColumns act on, and whose AfterDataRefresh
    ''' event this instance listens to.
    ''' </summary>
    <NonSerialized()>
    Private ForGrid As C1FlexGrid
    <NonSerialized()>
    Private GroupStyle As CellStyle
    ''' <summary>
    ''' Initialised to False by the constructor.
    ''' </summary>
    Public Customising As Boolean
    ''' <summary>
    ''' Master map from column name to settings. Every view property below is computed from it on
    ''' demand.
    ''' </summary>
    Public ColAction As clUnSortedList(Of String, ClColumnProperties)
    ''' <summary>
    ''' NumericAction values that NumericActionColumns treats as aggregating: Total, Average and
    ''' Count. None is left out.
    ''' </summary>
    Private lstNumericOptions As List(Of ClColumnProperties.ecolNumericActions)

    ''' <summary>
    ''' Returns all columns ordered by Sequence ascending, so columns left at the default -1 come
    ''' first. Example: A=2, B=-1, C=0 gives B, C, A. LINQ Order By is stable, so ties keep their
    ''' ColAction order.
    ''' </summary>
    Public ReadOnly Property ColumnSequence() As clUnSortedList(Of String, ClColumnProperties)
        Get
            Dim AsList As New List(Of ClColumnProperties)

            For Each column In ColAction.Values
                AsList.Add(column)
            Next

            AsList = (From c In AsList Order By c.Sequence).ToList
            Dim R As New clUnSortedList(Of String, ClColumnProperties)
            For Each column In AsList
                R.Add(column.ColName, column)
            Next
            Return R

        End Get
    End Property

    ''' <summary>
    ''' Columns whose ColumnFormat is not Nothing; FormatColumns applies these to the grid.
    ''' </summary>
    Public ReadOnly Property ColumnFormats As clUnSortedList(Of String, ClColumnProperties)
        Get
            Dim R As New clUnSortedList(Of String, ClColumnProperties)
            For Each column In ColAction.Values
                If column.ColumnFormat Is Nothing = False Then
                    R.Add(column.ColName, column)
                End If
            Next
            Return R
        End Get
    End Property

    ''' <summary>
    ''' Names of columns with AllowDraggingForColumn turned off. That flag defaults to True, so only
    ''' columns locked explicitly appear here.
    ''' </summary>
    Public ReadOnly Property LockedColumns As List(Of String)
        Get
            Dim R As New List(Of String)
            For Each col In ColAction.Values
                If col.AllowDraggingForColumn = False Then
                    R.Add(col.ColName)
                End If
            Next
            Return R
        End Get
    End Property

    ''' <summary>
    ''' Columns flagged IsPrivate, keyed by their ColName property rather than by their ColAction
    ''' key.
    ''' </summary>
    Public ReadOnly Property PrivateColumns() As clUnSortedList(Of String, ClColumnProperties)
        Get
            Dim R As New clUnSortedList(Of String, ClColumnProperties)
            For Each ColInfo As ClColumnProperties In ColAction.Values
                If ColInfo.IsPrivate = True Then

                    R.Add(ColInfo.ColName, ColInfo)

                End If
            Next
            Return R
        End Get
    End Property

    Public ReadOnly Property WrapColumns() As clUnSortedList(Of String, ClColumnProperties)
        Get
            Dim R As New clUnSortedList(Of String, ClColumnProperties)
            For Each ColInfo As ClColumnProperties In ColAction.Values
                If ColInfo.WordWrap = True Then
                    R.Add(ColInfo.ColName, ColInfo)

                End If
            Next
            Return R
        End Get
    End Property

    ''' <summary>
    ''' Columns whose ColSort holds any flag other than SortFlags.None.
    ''' </summary>
    Public ReadOnly Property SortedColumns() As clUnSortedList(Of String, ClColumnProperties)
        Get
            Dim R As New clUnSortedList(Of String, ClColumnProperties)
            For Each ColInfo As ClColumnProperties In ColAction.Values
                If ColInfo.ColSort <> SortFlags.None Then
                    R.Add(ColInfo.ColName, ColInfo)
                End If
            Next
            Return R
        End Get
    End Property

    ''' <summary>
    ''' Same filter as PageBreaks below, but returns the names only.
    ''' </summary>
    Public ReadOnly Property PageBreaksColNames() As List(Of String)
        Get
            Dim R As New List(Of String)
            For Each col In ColAction.Values
                If col.PageBreak = True Then
                    R.Add(col.ColName)
                End If
            Next
            Return R
        End Get
    End Property

    Public ReadOnly Property PageBreaks() As clUnSortedList(Of String, ClColumnProperties)
        Get
            Dim R As New clUnSortedList(Of String, ClColumnProperties)
            For Each ColInfo As ClColumnProperties In ColAction.Values
                If ColInfo.PageBreak = True Then
                    R.Add(ColInfo.ColName, ColInfo)

                End If
            Next
            Return R
        End Get
    End Property

    ''' <summary>
    ''' Public backing list. Reads through GroupColumnOrder overwrite or refill it.
    ''' </summary>
    Public mGroupColumnOrder As List(Of String)
    ''' <summary>
    ''' The getter derives the order from the GroupBy flags sorted by Sequence, not from what was
    ''' stored. An empty list is filled; a non-empty one is replaced with a new list. Example:
    ''' stored {"X","Y"} with X Sequence 3 and Y Sequence 1 reads back as {"Y","X"}. Values set
    ''' through the setter or added to the returned list therefore last only until the next read.
    ''' </summary>
    Public Property GroupColumnOrder() As List(Of String)
        Get
            ' Also taken when no column is grouped, in which case the list stays empty.
            If mGroupColumnOrder.Count = 0 Then
                For Each grp In GroupedColumns.Values
                    If mGroupColumnOrder.Contains(grp.ColName) = False Then
                        mGroupColumnOrder.Add(grp.ColName)
                    End If
                Next
            Else
                ' With no grouped columns NewCount is -1, the loop does not run, and the stored
                ' list becomes empty.
                Dim NewCount As Int64 = GroupedColumns.Count - 1
                Dim NewList As New List(Of String)
                For X As Int64 = 0 To NewCount
                    Dim V As String = (GroupedColumns.Keys.Item(X))
                    If NewList.Contains(V) = False Then
                        NewList.Add(V)
                    End If
                Next
                mGroupColumnOrder = NewList
            End If
            Return mGroupColumnOrder
        End Get
        Set(ByVal value As List(Of String))
            mGroupColumnOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Columns with GroupBy set, sorted by Sequence and keyed by ColName. GroupColumnOrder takes
    ''' its order from this.
    ''' </summary>
    Public ReadOnly Property GroupedColumns() As clUnSortedList(Of String, ClColumnProperties)
        Get
            Dim R As New clUnSortedList(Of String, ClColumnProperties)
            Dim Grouped As New List(Of ClColumnProperties)
            For Each ColInfo As ClColumnProperties In ColAction.Values
                If ColInfo.GroupBy = True Then
                    Grouped.Add(ColInfo)
                End If
            Next

            Grouped = (From g In Grouped Order By g.Sequence).ToList
            For Each ColInfo As ClColumnProperties In Grouped
                If ColInfo.GroupBy = True Then

                    R.Add(ColInfo.ColName, ColInfo)

                End If
            Next
            Return R
        End Get
    End Property

    ''' <summary>
    ''' Only columns that are not visible and also not private. Private columns are never included,
    ''' even though setting IsPrivate forces Visible off, so HideColumns leaves them alone.
    ''' </summary>
    Public ReadOnly Property HiddenColumns() As clUnSortedList(Of String, ClColumnProperties)
        Get
            Dim R As New clUnSortedList(Of String, ClColumnProperties)
            For Each ColInfo As ClColumnProperties In ColAction.Values
                If ColInfo.Visible = False And ColInfo.IsPrivate = False Then
                    R.Add(ColInfo.ColName, ColInfo)
                End If
            Next
            Return R
        End Get
    End Property
    ''' <summary>
    ''' With no Action given, returns every column whose NumericAction is Total, Average or Count.
    ''' With one given, returns only columns with that action, e.g. Average keeps only value 5. The
    ''' ContainsKey checks skip a second column that has the same ColName.
    ''' </summary>
    Public ReadOnly Property NumericActionColumns(Optional Action As ClColumnProperties.ecolNumericActions? = Nothing) As clUnSortedList(Of String, ClColumnProperties)
        Get
            Dim R As New clUnSortedList(Of String, ClColumnProperties)
            For Each ColInfo As ClColumnProperties In ColAction.Values
                If (lstNumericOptions.Contains(ColInfo.NumericAction)) Then
                    If Action IsNot Nothing Then
                        If CInt(ColInfo.NumericAction) = Action Then
                            If R.ContainsKey(ColInfo.ColName) = False Then R.Add(ColInfo.ColName, ColInfo)
                        End If
                    Else
                        If R.ContainsKey(ColInfo.ColName) = False Then R.Add(ColInfo.ColName, ColInfo)
                    End If
                End If
            Next
            Return R
        End Get
    End Property

    ''' <summary>
    ''' Indexer by column name. The getter returns Nothing for an unknown name. The setter adds or
    ''' replaces the entry under ColumnName without changing Props.ColName, then adds the name to
    ''' GroupColumnOrder or removes it to match Props.GroupBy. The value must not be Nothing,
    ''' because GroupBy is read after storing it.
    ''' </summary>
    Default Public Property ColInfo(ByVal ColumnName As String) As ClColumnProperties
        Get
            If ColAction.ContainsKey(ColumnName) = True Then Return (ColAction.Item(ColumnName))
            Return Nothing
        End Get
        Set(ByVal value As ClColumnProperties)
            Dim Props As ClColumnProperties = value
            If ColAction.ContainsKey(ColumnName) = True Then
                ColAction.Item(ColumnName) = Props
            Else
                ColAction.Add(ColumnName, Props)
            End If
            If Props.GroupBy = True Then
                If GroupColumnOrder.Contains(ColumnName) = False Then
                    GroupColumnOrder.Add(ColumnName)
                End If
            Else
                ' List.Remove returns False and does nothing when the name is absent.
                GroupColumnOrder.Remove(ColumnName)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Parses a comma-separated list of group column names, e.g. "Region, Year " becomes
    ''' {"Region","Year"}. Any name not yet in ColAction is added as a grouped column; existing
    ''' entries keep their current flags. String.Split always returns at least one element, so an
    ''' empty string yields {""}. The empty entry is skipped at creation, and the vbNullString test
    ''' then resets the order.
    ''' </summary>
    Public Sub GroupsChanged(ByVal Sender As Object, ByVal GroupsAsCsv As String)
        Dim grps() As String = GroupsAsCsv.Split(","c)
        Dim NewGrps As New List(Of String)
        If grps.Length > 0 Then
            For I = 0 To grps.Length - 1
                grps(I) = grps(I).Trim()
            Next

            NewGrps.AddRange(grps.ToList)
            For Each GrpName As String In NewGrps
                GrpName = GrpName.Trim
                If ColAction.ContainsKey(GrpName) = False Then
                    If GrpName <> vbNullString Then
                        ' addColumn's default GroupBy is False, so the flag is switched on through
                        ' the returned properties.
                        addColumn(GrpName).GroupBy = True
                    End If
                End If
            Next
        End If

        ' In VB an empty string compares equal to vbNullString here, so "" clears the group order
        ' and stops.
        If grps.Length <= 0 OrElse GroupsAsCsv = vbNullString Then
            GroupColumnOrder = New List(Of String)
            Exit Sub
        End If

        ' Clear empties the list a caller may still hold from an earlier read; the trimmed names,
        ' including any duplicates or blank entries, are then stored as is.
        GroupColumnOrder.Clear()
        GroupColumnOrder = grps.ToList

    End Sub


    ''' <summary>
    ''' Removes every column's settings. GroupColumnOrder is not touched, but its next read rebuilds
    ''' it from the now empty set.
    ''' </summary>
    Public Sub ResetCols()
        ColAction.Clear()
    End Sub

    ''' <summary>
    ''' Returns True whether or not the column existed.
    ''' </summary>
    Public Function RemoveColumn(ByVal ColumnName As String) As Boolean
        If ColAction.ContainsKey(ColumnName) = True Then
            ColAction.Remove(ColumnName)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Creates settings for a new column from the arguments and returns them. For an existing
    ''' column, only GroupColumnOrder is changed, by the GroupBy argument; the stored settings,
    ''' including their own GroupBy flag, are returned as they are.
    ''' </summary>
    Public Function addColumn(ByVal ColumnName As String, _
                            Optional ByVal IsVisible As Boolean = True, _
                            Optional ByVal Sequence As Integer = -1, _
                            Optional ByVal GroupBy As Boolean = False, _
                            Optional ByVal PageBreak As Boolean = False, _
                            Optional ByVal NumAction As ClColumnProperties.ecolNumericActions = ClColumnProperties.ecolNumericActions.None, _
                            Optional ByVal IsPrivate As Boolean = False, _
                            Optional ByVal ColumnFormat As String = Nothing) As ClColumnProperties

        Dim ColInfo As clGRidActions.ClColumnProperties

        If ColAction.ContainsKey(ColumnName) = False Then

            ColInfo = New clGRidActions.ClColumnProperties
            ColAction.Add(ColumnName, ColInfo)

        Else
            ColInfo = ColAction.Item(ColumnName)
            If GroupBy = True Then
                If GroupColumnOrder.Contains(ColumnName) = False Then
                    GroupColumnOrder.Add(ColumnName)
                End If
            Else
                GroupColumnOrder.Remove(ColumnName)
            End If
            Return ColInfo
        End If


        ' IsPrivate is assigned after Visible, so IsPrivate = True leaves the column invisible
        ' whatever IsVisible says.
        With ColInfo
            .ColName = ColumnName
            .GroupBy = GroupBy
            If GroupBy = True Then
                If GroupColumnOrder.Contains(ColumnName) = False Then
                    GroupColumnOrder.Add(ColumnName)
                End If
            Else
                GroupColumnOrder.Remove(ColumnName)
            End If
            .NumericAction = NumAction
            .PageBreak = PageBreak
            .Sequence = Sequence
            .Visible = IsVisible
            .IsPrivate = IsPrivate
            .Sequence = Sequence
            .ColumnFormat = ColumnFormat
        End With

        Return ColInfo
    End Function

    ''' <summary>
    ''' Creates the collections that every other member reads. The totals flag is set through its
    ''' field because no grid exists yet.
    ''' </summary>
    Public Sub New()
        ColAction = New clUnSortedList(Of String, ClColumnProperties)
        mGroupColumnOrder = New List(Of String)
        lstNumericOptions = New List(Of ClColumnProperties.ecolNumericActions)(
            {ClColumnProperties.ecolNumericActions.Total, _
            ClColumnProperties.ecolNumericActions.Average, _
            ClColumnProperties.ecolNumericActions.Count})
        Me.Customising = False
        Me.ShowGrandTotal = True
        mShowTotalsAtTop = True
    End Sub

    ''' <summary>
    ''' Runs New() first so the collections exist, then stores the grid and style before SetupStyles
    ''' reads both. GroupStyle must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal ForGrid As C1FlexGrid, ByVal GroupStyle As CellStyle)
        Me.New()

        Me.ForGrid = ForGrid
        Me.GroupStyle = GroupStyle
        SetupStyles()
        SetupHandlers()
    End Sub

    ''' <summary>
    ''' Fonts come from the grid's font. The Fixed style is 2pt larger, and the group style is bold
    ''' at the same size. The grand total and subtotal levels 0 to 4 get the group back colour
    ''' lightened by factors 0, 0.3, 0.4, 0.5, 0.6 and 0.7, so deeper levels are paler. Grand total
    ''' fonts are 2pt larger and level 0 is 1pt larger.
    ''' </summary>
    Public Sub SetupStyles()
        Dim Font = ForGrid.Font

        Dim BodyStyle As CellStyle = ForGrid.Styles.Item(CellStyleEnum.Fixed)

        Dim BackColor As Color = (GroupStyle.BackColor)
        Dim ForeColor As Color = (GroupStyle.ForeColor)


        BodyStyle.Font = New Font(Font.FontFamily, Font.Size + 2, Font.Style)


        GroupStyle.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Bold)

        Dim GfStyle As CellStyle = ForGrid.Styles.Item(CellStyleEnum.GrandTotal)
        GfStyle.BackColor = LightenColor(BackColor, 0)
        GfStyle.Font = New Font(Font.FontFamily, Font.Size + 2, FontStyle.Regular)
        GfStyle.ForeColor = ForeColor

        Dim GnStyle As CellStyle = ForGrid.Styles.Item(CellStyleEnum.Subtotal0)
        GnStyle.BackColor = LightenColor(BackColor, 0.3)
        GnStyle.Font = New Font(Font.FontFamily, Font.Size + 1, FontStyle.Regular)
        GnStyle.ForeColor = ForeColor

        Dim GrStyle As CellStyle = ForGrid.Styles.Item(CellStyleEnum.Subtotal1)
        GrStyle.BackColor = LightenColor(BackColor, 0.4)
        GrStyle.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Regular)
        GrStyle.ForeColor = ForeColor

        Dim SrStyle As CellStyle = ForGrid.Styles.Item(CellStyleEnum.Subtotal2)
        SrStyle.BackColor = LightenColor(BackColor, 0.5)
        SrStyle.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Regular)
        SrStyle.ForeColor = ForeColor

        Dim FixedStyle As CellStyle = ForGrid.Styles.Item(CellStyleEnum.Subtotal3)
        FixedStyle.BackColor = LightenColor(BackColor, 0.6)
        FixedStyle.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Regular)
        FixedStyle.ForeColor = ForeColor

        Dim NormalStyle As CellStyle = ForGrid.Styles.Item(CellStyleEnum.Subtotal4)
        NormalStyle.BackColor = LightenColor(BackColor, 0.7)
        NormalStyle.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Regular)
        NormalStyle.ForeColor = ForeColor

        ' The GrandTotal style is fetched again and given the same values as above.
        Dim GroupStyleSettings As CellStyle = ForGrid.Styles.Item(CellStyleEnum.GrandTotal)
        GroupStyleSettings.BackColor = LightenColor(BackColor, 0)
        GroupStyleSettings.Font = New Font(Font.FontFamily, Font.Size + 2, FontStyle.Regular)
        GroupStyleSettings.ForeColor = ForeColor
    End Sub

    ''' <summary>
    ''' Scales each RGB channel by (1 + PercentageAdjustment), rounds it, and caps it at 255.
    ''' Example with 0.3: a channel of 100 becomes 130, and 200 would become 260, so it is set to
    ''' 255. A factor of 0 returns the colour unchanged, and a zero channel stays zero, so black is
    ''' not lightened.
    ''' </summary>
    Public Function LightenColor(ByVal FromColor As Color, Optional ByVal PercentageAdjustment As Double = 0.3) As Color
        Dim newCL As New clsSkin2.HlsColor()
        newCL.Color = FromColor

        Dim Percent As Double = PercentageAdjustment

        If newCL.Blue + newCL.Blue * Percent > 255 Then
            newCL.Blue = 255
        Else
            newCL.Blue = Math.Round(newCL.Blue + newCL.Blue * Percent)
        End If

        If newCL.Red + newCL.Red * Percent > 255 Then
            newCL.Red = 255
        Else
            newCL.Red = Math.Round(newCL.Red + newCL.Red * Percent)
        End If

        If newCL.Green + newCL.Green * Percent > 255 Then
            newCL.Green = 255
        Else
            newCL.Green = Math.Round(newCL.Green + newCL.Green * Percent)
        End If

        Return newCL.Color

    End Function

    ''' <summary>
    ''' Removing before adding keeps repeated calls from attaching the handler twice; removing an
    ''' unattached handler does nothing.
    ''' </summary>
    Public Sub SetupHandlers()

        RemoveHandler ForGrid.AfterDataRefresh, AddressOf GridAfterDatarefresh
        AddHandler ForGrid.AfterDataRefresh, AddressOf GridAfterDatarefresh

    End Sub

    Public Sub HideColumns()

        If HiddenColumns.Count > 0 Then
            For X As Integer = 0 To HiddenColumns.Count - 1
                ' IndexOf returns -1 for a name the grid does not have, and such columns are
                ' skipped. Columns are only hidden here, never shown again.
                Dim ColIndex As Integer = ForGrid.Cols.IndexOf(HiddenColumns.Values.Item(X).ColName)
                If ColIndex < 0 Then Continue For
                ForGrid.Cols(ColIndex).Visible = False
            Next
        End If

    End Sub

    ''' <summary>
    ''' Applies each stored format string to the grid column of the same name, then autosizes that
    ''' column so the formatted values fit. Names missing from the grid are skipped.
    ''' </summary>
    Public Sub FormatColumns()
        If ColumnFormats.Count > 0 Then
            Dim HighestCol As Integer = ColumnFormats.Keys.Count - 1

            For ColNum As Integer = 0 To HighestCol
                Dim ColName As String = ColumnFormats.Keys(ColNum)
                Dim ColFormat As String = ColumnFormats(ColName).ColumnFormat
                Dim ColPos As Integer = ForGrid.Cols.IndexOf(ColName)
                If ColPos >= 0 Then
                    If ColFormat IsNot Nothing Then
                        ForGrid.Cols(ColName).Format = ColFormat
                        ForGrid.AutoSizeCol(ColPos)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs after each grid data refresh so the hidden state and formats are applied again to the
    ''' refreshed columns.
    ''' </summary>
    Public Sub GridAfterDatarefresh(ByVal Sender As Object, ByVal e As EventArgs)

        HideColumns()
        FormatColumns()

    End Sub

    ''' <summary>
    ''' Settings for one column. Defaults: visible, Sequence -1, draggable, no sort, no page break,
    ''' no grouping and NumericAction None.
    ''' </summary>
    Public Class ClColumnProperties

        Private mColName As String = ""
        Private mVisible As Boolean = True
        Private mSequence As Integer = -1
        Private mPageBreak As Boolean = False
        Private mGroupBy As Boolean = False
        Private mIsPrivate As Boolean = False
        Private mColumnFormat As String = Nothing
        Private mWordWrap As Boolean = False
        Private mWordWrapColWidth As Integer = -1
        Private mAllowDraggingForColumn As Boolean = True
        Private mColSort As SortFlags = SortFlags.None
        Private mNumericAction As ecolNumericActions = ecolNumericActions.None

        Public Property ColSort As SortFlags
            Get
                Return mColSort
            End Get
            Set(ByVal value As SortFlags)
                mColSort = value
            End Set
        End Property

        Public Property ColName As String
            Get
                Return mColName
            End Get
            Set(ByVal value As String)
                mColName = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
            End Set
        End Property

        Public Property Sequence As Integer
            Get
                Return mSequence
            End Get
            Set(ByVal value As Integer)
                mSequence = value
            End Set
        End Property

        Public Property PageBreak As Boolean
            Get
                Return mPageBreak
            End Get
            Set(ByVal value As Boolean)
                mPageBreak = value
            End Set
        End Property

        Public Property GroupBy As Boolean
            Get
                Return mGroupBy
            End Get
            Set(ByVal value As Boolean)
                mGroupBy = value
            End Set
        End Property

        ''' <summary>
        ''' Setting True also forces Visible to False. Setting False later does not restore
        ''' visibility, so the column must be made visible again separately.
        ''' </summary>
        Public Property IsPrivate As Boolean
            Get
                Return mIsPrivate
            End Get
            Set(ByVal value As Boolean)
                If value = True Then
                    mVisible = False
                End If
                mIsPrivate = value
            End Set
        End Property

        Public Property ColumnFormat As String
            Get
                Return mColumnFormat
            End Get
            Set(ByVal value As String)
                mColumnFormat = value
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                Return mWordWrap
            End Get
            Set(ByVal value As Boolean)
                mWordWrap = value
            End Set
        End Property

        Public Property WordWrapColWidth As Integer
            Get
                Return mWordWrapColWidth
            End Get
            Set(ByVal value As Integer)
                mWordWrapColWidth = value
            End Set
        End Property

        Public Property AllowDraggingForColumn As Boolean
            Get
                Return mAllowDraggingForColumn
            End Get
            Set(ByVal value As Boolean)
                mAllowDraggingForColumn = value
            End Set
        End Property

        Public Property NumericAction As ecolNumericActions
            Get
                Return mNumericAction
            End Get
            Set(ByVal value As ecolNumericActions)
                mNumericAction = value
            End Set
        End Property

        ''' <summary>
        ''' Values are non-consecutive integers. NumericActionColumns compares these integer values
        ''' when matching an action.
        ''' </summary>
        Public Enum ecolNumericActions As Integer
            None = 0
            Total = 2
            Average = 5
            Count = 4
        End Enum
    End Class

End Class
End Namespace
