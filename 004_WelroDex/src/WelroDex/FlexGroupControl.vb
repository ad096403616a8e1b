Imports C1.Win.C1FlexGrid

Namespace WelroDex
''' <summary>
''' The report generator's grid with grouping: a bar above the grid lists the columns the rows are
''' grouped on (Groups, as CSV); the grid shows those columns first, sorted, with a node row for each
''' group, and optionally a filter row under the headings.
''' </summary>
Public Class FlexGroupControl
    Inherits UserControl
    Implements System.ComponentModel.ISupportInitialize

    ''' <summary>
    ''' What the user changed in the report's layout, reported through Customised.
    ''' </summary>
    Public Enum eCustomisationAction
        GroupChange
        SortOrder
        ColumnMoved
        ColumnTotaled
        ColumnAveraged
        ColumnHidden
        ColumnPageBreak
    End Enum

    Public Event GroupsChanged(ByVal Sender As Object, ByVal GroupsAsCSV As String)
    Public Event GridSorted(ByVal sender As Object, ByVal e As EventArgs)
    Public Event Customised(ByVal sender As Object, ByVal ActionPerformed As eCustomisationAction)
    Public Event ShowGridCounts()

    Private _grid As C1FlexGrid
    Private ReadOnly _groupBar As FlowLayoutPanel
    Private ReadOnly _groups As New List(Of String)
    Private _filterRow As Boolean
    Private _showCount As Boolean

    ''' <summary>
    ''' Set when the groups or data changed, so the next UpdateGroups rebuilds the grouping.
    ''' </summary>
    Public _dirty As Boolean
    ''' <summary>
    ''' The style of the group (node) rows.
    ''' </summary>
    Public _styleGroup As CellStyle

    Public Property AllowSorting As Boolean = True
    Public Property AllowDragging As String = ""
    Public Property AllowFiltering As String = ""
    Public Property Image As Image
    Public Property InstantGroupTotalEnabled As Boolean
    Public Property LockedColumnsNames As List(Of String)
    Public Property NumericActionColumns As clUnSortedList(Of String, clGRidActions.ClColumnProperties)
    Public Property PrivateColumnNames As clUnSortedList(Of String, clGRidActions.ClColumnProperties)

    Public Sub New()
        MyBase.New()
        _grid = New C1FlexGrid
        _grid.Dock = DockStyle.Fill
        _groupBar = New FlowLayoutPanel
        _groupBar.Dock = DockStyle.Top
        _groupBar.Height = 30
        _groupBar.Padding = New Padding(4)
        Me.Controls.Add(_grid)
        Me.Controls.Add(_groupBar)
        ' The report forms ask for the group style by the name "grid" (frmRGBaseReport.4.vb).
        _styleGroup = _grid.Styles.Add("grid")
        AddHandler _grid.AfterSort, AddressOf Grid_AfterSort
        AddHandler _grid.AfterDataRefresh, AddressOf Grid_AfterDataRefresh
    End Sub

    ''' <summary>
    ''' Setting it puts another grid in the control's place, with the same handlers.
    ''' </summary>
    Public Property Grid As C1FlexGrid
        Get
            Return _grid
        End Get
        Set(value As C1FlexGrid)
            If value Is Nothing OrElse value Is _grid Then Return
            RemoveHandler _grid.AfterSort, AddressOf Grid_AfterSort
            RemoveHandler _grid.AfterDataRefresh, AddressOf Grid_AfterDataRefresh
            Me.Controls.Remove(_grid)
            _grid = value
            _grid.Dock = DockStyle.Fill
            Me.Controls.Add(_grid)
            _grid.BringToFront()
            _styleGroup = If(_grid.Styles.Contains("grid"), _grid.Styles("grid"), _grid.Styles.Add("grid"))
            AddHandler _grid.AfterSort, AddressOf Grid_AfterSort
            AddHandler _grid.AfterDataRefresh, AddressOf Grid_AfterDataRefresh
        End Set
    End Property

    ''' <summary>
    ''' The grid that shows the grouped rows.
    ''' </summary>
    Public ReadOnly Property GroupGrid As C1FlexGrid
        Get
            Return _grid
        End Get
    End Property

    Public ReadOnly Property Styles As CellStyleCollection
        Get
            Return _grid.Styles
        End Get
    End Property

    ''' <summary>
    ''' The grouping columns, comma separated, outermost first. Setting them regroups the grid and
    ''' raises GroupsChanged; the report sets them itself, so this is no customisation by the user.
    ''' </summary>
    Public Property Groups As String
        Get
            Return String.Join(",", _groups)
        End Get
        Set(value As String)
            _groups.Clear()
            If Not String.IsNullOrEmpty(value) Then
                For Each g As String In value.Split(","c)
                    If g.Trim <> "" AndAlso Not _groups.Contains(g.Trim) Then _groups.Add(g.Trim)
                Next
            End If
            _dirty = True
            UpdateGroups()
            ShowGroupBar()
            RaiseEvent GroupsChanged(Me, Groups)
        End Set
    End Property

    Public ReadOnly Property GroupsAsCSV As String
        Get
            Return Groups
        End Get
    End Property

    Public Property ShowGroups As Boolean
        Get
            Return _groupBar.Visible
        End Get
        Set(value As Boolean)
            _groupBar.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Whether an empty fixed row under the headings takes filter text.
    ''' </summary>
    Public Property FilterRow As Boolean
        Get
            Return _filterRow
        End Get
        Set(value As Boolean)
            If value = _filterRow Then Return
            _filterRow = value
            If value Then
                _grid.Rows.Fixed += 1
            ElseIf _grid.Rows.Fixed > 1 Then
                _grid.Rows.Fixed -= 1
            End If
        End Set
    End Property

    Public Property FilterRowVisible As Boolean
        Get
            Return FilterRow
        End Get
        Set(value As Boolean)
            FilterRow = value
        End Set
    End Property

    Public Sub RemoveFilterRow()
        FilterRow = False
    End Sub

    Public Sub RemoveGroupFilterRow()
        FilterRow = False
        ShowGroups = False
    End Sub

    ''' <summary>
    ''' Whether each group row shows its count of rows.
    ''' </summary>
    Public Property ShowCount As Boolean
        Get
            Return _showCount
        End Get
        Set(value As Boolean)
            If value = _showCount Then Return
            _showCount = value
            _dirty = True
            UpdateGroups()
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the grouping when it is out of date: the group columns are moved to the front in
    ''' order, the rows sorted on them, and a node row inserted for each group at each level, with
    ''' each of the report's numeric columns totalled, averaged or counted as its action says.
    ''' </summary>
    Public Sub UpdateGroups()
        ' The report's private columns (keys such as IDs) are never shown.
        If PrivateColumnNames IsNot Nothing Then
            For Each name As String In PrivateColumnNames.Keys
                If _grid.Cols.IndexOf(name) >= 0 Then _grid.Cols(name).Visible = False
            Next
        End If
        If Not _dirty Then Return
        _dirty = False
        _grid.Subtotal(AggregateEnum.Clear)
        If _grid.Rows.Count <= _grid.Rows.Fixed Then Return
        Dim first As Integer = _grid.Cols.Fixed
        Dim level As Integer = 0
        For Each name As String In _groups
            Dim c As Integer = _grid.Cols.IndexOf(name)
            If c < 0 Then Continue For
            _grid.Cols.Move(c, first + level)
            level += 1
        Next
        If level = 0 Then
            RaiseEvent ShowGridCounts()
            Return
        End If
        If AllowSorting Then _grid.Sort(SortFlags.Ascending, first, first + level - 1)
        ' The group columns are hidden by the reports: the group rows show their names in the next one.
        If first + level < _grid.Cols.Count Then _grid.Tree.Column = first + level
        For l As Integer = 0 To level - 1
            Dim caption As String = If(_showCount, "{0}", "")
            _grid.Subtotal(If(_showCount, AggregateEnum.Count, AggregateEnum.None), l, first, first + l, first + l, caption)
            If NumericActionColumns IsNot Nothing Then
                For Each col As clGRidActions.ClColumnProperties In NumericActionColumns.Values
                    Dim tc As Integer = _grid.Cols.IndexOf(col.ColName)
                    Dim agg As AggregateEnum = If(col.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Average, AggregateEnum.Average,
                                                  If(col.NumericAction = clGRidActions.ClColumnProperties.ecolNumericActions.Count, AggregateEnum.Count, AggregateEnum.Sum))
                    If tc >= 0 Then _grid.Subtotal(agg, l, first, first + l, tc, caption)
                Next
            End If
        Next
        For r As Integer = _grid.Rows.Fixed To _grid.Rows.Count - 1
            If _grid.Rows(r).IsNode Then _grid.Rows(r).Style = _styleGroup
        Next
        RaiseEvent ShowGridCounts()
    End Sub

    ''' <summary>
    ''' The grid takes the room under the group bar, also where the form docks it to the bottom.
    ''' </summary>
    Protected Overrides Sub OnLayout(e As LayoutEventArgs)
        If _grid.Dock = DockStyle.Bottom Then _grid.Height = Math.Max(0, ClientSize.Height - If(_groupBar.Visible, _groupBar.Height, 0))
        MyBase.OnLayout(e)
    End Sub

    Private Sub ShowGroupBar()
        _groupBar.Controls.Clear()
        For Each g As String In _groups
            Dim lbl As New Label
            lbl.AutoSize = True
            lbl.BorderStyle = BorderStyle.FixedSingle
            lbl.Padding = New Padding(3)
            lbl.Text = g
            _groupBar.Controls.Add(lbl)
        Next
    End Sub

    Private Sub Grid_AfterSort(ByVal sender As Object, ByVal e As SortColEventArgs)
        RaiseEvent GridSorted(Me, e)
        RaiseEvent Customised(Me, eCustomisationAction.SortOrder)
    End Sub

    Private Sub Grid_AfterDataRefresh(ByVal sender As Object, ByVal e As EventArgs)
        _dirty = True
        UpdateGroups()
    End Sub

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        _dirty = True
        UpdateGroups()
    End Sub

End Class
End Namespace
