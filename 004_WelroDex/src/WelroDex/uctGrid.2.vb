' Sets up a DataGridView held in mGrid as the body of the user control. The load handler parents
' the grid, docks it to fill the control, and builds the header, cell and row-header styles from
' mFont and stored settings. Sorting is handed to the grid as a SortRequest that carries the
' grid's column info. The scrollbar refresh resets usrScrollBars while keeping the scroll
' position. Font, multi-select, selection mode and header height are read only when the load
' handler runs, so they must be set before it to take effect.
Namespace WelroDex
Partial Public Class uctGrid
    Inherits UserControl

#Region "Events"

    Public Event usrRowOrderChanged As usrRowOrderChangedEventHandler
    Public Event usrButtonClicked As usrButtonClickedEventHandler
    Public Event PaintBackground As PaintBackgroundEventHandler

#End Region

    ''' <summary>
    ''' This only stores the three colours in fields; nothing here applies them to rows already
    ''' shown.
    ''' </summary>
    Public Sub SetReadOnlyColours(ByVal ReadOnlyBG As Color, ByVal NormalBG As Color, ByVal AltRowBG As Color)
        mclrReadOnlyBG = ReadOnlyBG
        mclrNormalBG = NormalBG
        mclrAltRowBG = AltRowBG
    End Sub

    ''' <summary>
    ''' Setting this after the load handler has run leaves the grid unchanged, because the styles
    ''' take mFont only at that moment.
    ''' </summary>
    Public Property Font() As Font
        Get
            Return mFont
        End Get
        Set(ByVal Value As Font)
            mFont = Value
        End Set
    End Property

    Private Sub uctGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        With mGrid
            .Parent = Me
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            Dim dgvcsHeader As New DataGridViewCellStyle()
            dgvcsHeader.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgvcsHeader.BackColor = SystemColors.Control
            dgvcsHeader.Font = mFont
            dgvcsHeader.ForeColor = SystemColors.WindowText
            dgvcsHeader.SelectionBackColor = SystemColors.Highlight
            dgvcsHeader.SelectionForeColor = SystemColors.HighlightText
            dgvcsHeader.WrapMode = DataGridViewTriState.True
            .ColumnHeadersDefaultCellStyle = dgvcsHeader

            ' Header height is clamped to at least 4 pixels; for example, a stored height of 0
            ' gives 4, while 25 stays 25.
            .ColumnHeadersHeight = If(miColHeaderHeight < 4, 4, miColHeaderHeight)
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing

            Dim dgvcsPrimary As New DataGridViewCellStyle()
            dgvcsPrimary.Alignment = DataGridViewContentAlignment.MiddleRight
            dgvcsPrimary.BackColor = SystemColors.Window
            dgvcsPrimary.Font = mFont
            dgvcsPrimary.ForeColor = SystemColors.WindowText
            dgvcsPrimary.Format = ""
            dgvcsPrimary.NullValue = Nothing
            dgvcsPrimary.SelectionBackColor = SystemColors.Highlight
            dgvcsPrimary.SelectionForeColor = SystemColors.HighlightText
            dgvcsPrimary.WrapMode = DataGridViewTriState.True
            .DefaultCellStyle = dgvcsPrimary
            .Dock = DockStyle.Fill
            .EditMode = DataGridViewEditMode.EditOnEnter
            .Location = New System.Drawing.Point(0, 0)
            .MultiSelect = mbAllowMultiSelect
            .Name = "grid"
            Dim dgvcsSecondary As New DataGridViewCellStyle()
            dgvcsSecondary.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgvcsSecondary.BackColor = SystemColors.Control
            dgvcsSecondary.Font = mFont
            dgvcsSecondary.ForeColor = SystemColors.WindowText
            dgvcsSecondary.SelectionBackColor = SystemColors.Highlight
            dgvcsSecondary.SelectionForeColor = SystemColors.HighlightText
            dgvcsSecondary.WrapMode = DataGridViewTriState.False
            .RowHeadersDefaultCellStyle = dgvcsSecondary
            ' Row headers are hidden, so the secondary style and the 150-pixel width only matter
            ' if they are made visible later.
            .RowHeadersVisible = False
            .RowHeadersWidth = 150
            .SelectionMode = mSelectionMode
            .ShowEditingIcon = False
            .Size = New Size(418, 277)
        End With
    End Sub

    Public Sub usrSort(ByVal ColumnIndex As Integer, ByVal SortOrder As SortOrder, Optional ByVal ThenByColumnIndex As Integer = -1)
        ' Out-of-range column indexes are ignored silently rather than raising an error.
        If ColumnIndex < 0 Then Exit Sub
        If ColumnIndex >= Me.mGrid.ColumnCount Then Exit Sub
        ' ThenByColumnIndex defaults to -1 and is passed unchanged to SortRequest along with
        ' mGrid.mColInfo.
        Me.mGrid.Sort(New SortRequest(ColumnIndex, SortOrder, mGrid.mColInfo, ThenByColumnIndex))
    End Sub

    Public Sub usrRefreshScrollbars()
        Dim FDR As Integer
        Dim FDC As Integer
        Dim sb As ScrollBars

        ' Both indexes are -1 when nothing is displayed, and the checks below use that to skip
        ' restoring.
        FDR = mGrid.FirstDisplayedScrollingRowIndex
        FDC = mGrid.FirstDisplayedScrollingColumnIndex

        ' Switching to None and back to the saved value rebuilds the scrollbars, so the first
        ' displayed row and column saved above are reapplied afterwards.
        sb = usrScrollBars
        usrScrollBars = ScrollBars.None
        usrScrollBars = sb

        If FDR > -1 Then
            mGrid.FirstDisplayedScrollingRowIndex = FDR
        End If

        If FDC > -1 Then
            mGrid.FirstDisplayedScrollingColumnIndex = FDC
        End If
    End Sub

End Class
End Namespace
