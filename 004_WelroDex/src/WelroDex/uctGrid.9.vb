' Extends the grid so that typed combo text and individual cells can be managed from outside.
' AddEditingItemToComboListIfRequired takes the text held in msComboText, adds it to the current
' combo column's list if it is new, and makes it the cell's value. colInfo holds one column's
' type, width, header text, read-only flag and visibility. cellInfo takes a list of these, indexed
' in the same order as the grid's columns, and resolves a column and row pair to a cell. When row
' headers are shown, column 0 of that pair means the row header, and ComboIndex and ToolTipText
' both read and write through the resolved cell.
Namespace WelroDex
Partial Public Class uctGrid
    Inherits System.Windows.Forms.UserControl

    Partial Public Class MyDataGridView
        Inherits System.Windows.Forms.DataGridView

        'Wrapper to make PaintBackground accessable
        Public Delegate Sub InterceptPaintBackgroundEventHandler(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal gridBounds As Rectangle, ByRef Handled As Boolean)
        ''' <summary>
        ''' The current cell must be in a DataGridViewComboBoxColumn, because the column is cast to
        ''' that type. After the call, msComboText is always empty, whether or not any text was
        ''' added.
        ''' </summary>
        Public Sub AddEditingItemToComboListIfRequired(ByVal EnterKeyPressed As Boolean)


            'New item was added / typed into a combo cell
            'Check to see if the item is already in the list
            msComboText = msComboText.Trim

            If msComboText <> "" Then
                Dim combo As DataGridViewComboBoxColumn = Me.Columns(CurrentCell.ColumnIndex)

                ' Contains stops repeated entry of the same text from adding duplicate list items.
                If combo.Items.Contains(msComboText) = False Then
                    combo.Items.Add(msComboText)
                End If

                ' The value is set after the item is added, so the new value is always in the
                ' list.
                CurrentCell.Value = msComboText
            End If

            msComboText = ""


            ' Setting CurrentCell to Nothing and back ends and commits the edit, then selects the
            ' same cell again.
            If EnterKeyPressed = True Then
                Dim c = CurrentCell
                CurrentCell = Nothing
                Me.CurrentCell = c
            End If

        End Sub

    End Class

    <Serializable()> _
    Public Class colInfo


        Public Type As enumType
        Public Width As Integer
        Public HeaderText As String
        Public [ReadOnly] As Boolean
        Public Visible As Boolean

        Public Sub New()

        End Sub
        Public Sub New(ByVal Type As enumType, ByVal Width As Integer, ByVal HeaderText As String, ByVal [ReadOnly] As Boolean, ByVal Visible As Boolean)
            Me.Type = Type
            Me.Width = Width
            Me.HeaderText = HeaderText
            Me.ReadOnly = [ReadOnly]
            Me.Visible = Visible
        End Sub
    End Class

    Partial Public Class cellInfo


        ''' <summary>
        ''' The Column index is in the caller's numbering. When row headers are visible it is one
        ''' higher than the grid's own column index.
        ''' </summary>
        Private Row As Integer
        Private Column As Integer
        Private _grid As DataGridView
        Private _columnInfos As List(Of colInfo)

        Private _readOnlyColor As Color
        Private _evenRowColour As Color
        Private _altRowColor As Color

        ''' <summary>
        ''' The three colours are stored for read-only, normal and alternate rows. Nothing in the
        ''' methods shown here reads them.
        ''' </summary>
        Sub New(ByVal Grid As DataGridView, ByVal ColIndex As Integer, ByVal RowIndex As Integer, ByVal ColumnInfos As List(Of colInfo), ByVal ReadOnlyBG As Color, ByVal NormalBG As Color, ByVal AltRowBG As Color)
            Me._grid = Grid
            Me.Column = ColIndex
            Me.Row = RowIndex
            Me._columnInfos = ColumnInfos

            Me._readOnlyColor = ReadOnlyBG
            Me._evenRowColour = NormalBG
            Me._altRowColor = AltRowBG
        End Sub
        ''' <summary>
        ''' Returns Nothing when Row is outside 0 to Rows.Count - 1. For example, with row headers
        ''' shown, Column 3 resolves to Cells(2) and Column 0 resolves to the row's HeaderCell.
        ''' </summary>
        Private Function GetCell() As DataGridViewCell
            Dim o As DataGridViewCell = Nothing
            If Me.Row > -1 AndAlso Me.Row < Me._grid.Rows.Count Then
                If Me._grid.RowHeadersVisible Then
                    If Me.Column = 0 Then
                        'Column 0 is the row header
                        o = Me._grid.Rows(Me.Row).HeaderCell
                    ElseIf Me.Column - 1 < Me._grid.Columns.Count Then
                        o = CType(Me._grid.Rows(Me.Row).Cells(Me.Column - 1), DataGridViewCell)
                    End If
                Else
                    o = CType(Me._grid.Rows(Me.Row).Cells(Me.Column), DataGridViewCell)
                End If
            End If
            Return o
        End Function

        ''' <summary>The style of the cell; Nothing for a row out of range.</summary>
        Public ReadOnly Property Style As DataGridViewCellStyle
            Get
                Dim c As DataGridViewCell = GetCell()
                If c Is Nothing Then Return Nothing
                Return c.Style
            End Get
        End Property

        ''' <summary>
        ''' Gets the position of the cell's value in its item list. It returns -1 when there is no
        ''' cell, when the column is the row header, when the column's colInfo type is not COMBO or
        ''' EDITABLE_COMBO, or when the value is not found.
        ''' </summary>
        Property ComboIndex() As Integer
            Get
                Dim iCellOffset As Integer
                Dim oBaseCell As DataGridViewCell = GetCell()
                Dim oSelectedCell As DataGridViewComboBoxCell


                If Me._grid.RowHeadersVisible Then
                    iCellOffset = 1
                Else
                    iCellOffset = 0
                End If

                If oBaseCell Is Nothing Then Return -1
                'Disallows: whatever else

                If Me.Column - iCellOffset < 0 Then Return -1
                'Disallows: -1

                If _columnInfos(Me.Column - iCellOffset).Type <> enumType.COMBO AndAlso _columnInfos(Me.Column - iCellOffset).Type <> enumType.EDITABLE_COMBO Then Return -1
                'Disallows: intIndex <> the index of a combo box

                oSelectedCell = CType(oBaseCell, Global.System.Windows.Forms.DataGridViewComboBoxCell)

                Dim I As Integer
                For I = 0 To oSelectedCell.Items.Count - 1
                    ' This compares the value with each item in turn and returns the first match.
                    ' If the list has "A", "B", "B" and the value is "B", the result is 1.
                    If oSelectedCell.Value = oSelectedCell.Items(I) Then
                        Return I
                    End If
                Next

                Return -1

            End Get
            Set(ByVal Value As Integer)
                Dim cell = GetCell()
                If cell Is Nothing Then Exit Property

                Dim iCellOffset As Integer

                If Me._grid.RowHeadersVisible Then
                    iCellOffset = 1
                Else
                    iCellOffset = 0
                End If

                If Me.Column - iCellOffset < 0 Then Exit Property


                If _columnInfos(Me.Column - iCellOffset).Type <> enumType.COMBO AndAlso _columnInfos(Me.Column - iCellOffset).Type <> enumType.EDITABLE_COMBO Then Exit Property

                Dim GridCell As DataGridViewComboBoxCell
                GridCell = CType(cell, DataGridViewComboBoxCell)
                ' An index at or past the end of the list is ignored, and the current value stays
                ' as it is.
                If Value >= GridCell.Items.Count Then Exit Property
                ' A negative index makes Items throw. The empty Catch swallows that, so the cell
                ' keeps its previous value.
                Try
                    GridCell.Value = GridCell.Items(Value)

                Catch ex As Exception
                End Try
            End Set
        End Property
        Property ToolTipText() As String
            Get
                Dim cell As DataGridViewCell = GetCell()
                Dim prefixOffset As Integer = 0

                ' The property is a String, so -1 comes back as the text "-1" when there is no
                ' cell or the column is the row header.
                If cell Is Nothing Then Return -1
                If Me._grid.RowHeadersVisible Then
                    prefixOffset = 1
                End If

                If Me.Column - prefixOffset < 0 Then Return -1

                Return cell.ToolTipText

            End Get
            Set(ByVal value As String)
                Dim cell As DataGridViewCell = GetCell()
                Dim prefixOffset As Integer = 0

                'no point changing the tooltiptext on the editing icon
                If cell Is Nothing Then Exit Property
                If Me._grid.RowHeadersVisible Then
                    prefixOffset = 1
                End If

                ' With row headers shown, Column 0 is the header, and its tooltip is never
                ' changed.
                If Me.Column - prefixOffset < 0 Then Exit Property
                cell.ToolTipText = value

            End Set
        End Property
    End Class


End Class
End Namespace
