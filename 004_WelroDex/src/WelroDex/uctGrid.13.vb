' Nested helper classes give callers row-level access to the control's inner DataGridView, mGrid:
' rowAddInfo adds, inserts, clears and counts rows, and rowInfo reads and changes one row picked
' by index when it is built. Both pass cell values through FillRowCells, which puts the first
' value in the row header when miRowHeaderWidth is above zero, then refreshes the scrollbars. The
' add and insert methods set the owner's mbIgnoreNextRowEnter flag before they change rows. Each
' Do loop runs once and serves only as a block that Exit Do can leave early.
Option Strict On
Option Explicit On

Namespace WelroDex
Partial Public Class uctGrid
	Inherits UserControl

	Public Class rowAddInfo
		Dim _ownerGrid As uctGrid

		Public Sub Insert(Tag As Object, Index As Int32, ByVal ParamArray vals() As Object)
			Do
				' With no columns there is nowhere to put values, so the call does nothing.
				If _ownerGrid.mGrid.Columns.Count = 0 Then Exit Do

				If Not _ownerGrid.mbIgnoreNextRowEnter Then
					' The flag is only ever set to True here, never cleared.
					_ownerGrid.mbIgnoreNextRowEnter = True
				End If

				' Rows.Insert already writes vals into the cells; FillRowCells then rewrites them
				' with the row-header shift applied.
				_ownerGrid.mGrid.Rows.Insert(Index, vals)

				CType(_ownerGrid.mGrid.Rows(Index), DataGridViewBand).Tag = Tag

				_ownerGrid.FillRowCells(Index, vals)

				Exit Do
			Loop
		End Sub

		Public Sub Add(Tag As Object, ByVal ParamArray vals() As Object)
			Dim Index As Int32

			Do
				If _ownerGrid.mGrid.Columns.Count = 0 Then Exit Do

				If Not _ownerGrid.mbIgnoreNextRowEnter Then
					_ownerGrid.mbIgnoreNextRowEnter = True
				End If

				' Rows.Add returns the new row's index, so Tag and values go to the row just
				' created.
				Index = _ownerGrid.mGrid.Rows.Add()

				CType(_ownerGrid.mGrid.Rows(Index), DataGridViewBand).Tag = Tag

				_ownerGrid.FillRowCells(Index, vals)

				Exit Do
			Loop
		End Sub

		Public Sub Add(Tag As Object, ForeColour As Color, BackColour As Color, ByVal ParamArray vals() As Object)
			Dim Index As Int32

			Do
				If _ownerGrid.mGrid.Columns.Count = 0 Then Exit Do

				If Not _ownerGrid.mbIgnoreNextRowEnter Then
					_ownerGrid.mbIgnoreNextRowEnter = True
				End If

				Index = _ownerGrid.mGrid.Rows.Add()

				_ownerGrid.mGrid.Rows.Item(Index).Tag = Tag

				' These colours go on the row's DefaultCellStyle, which per-cell Style colours set
				' through rowInfo take priority over.
				_ownerGrid.mGrid.Rows.Item(Index).DefaultCellStyle.ForeColor = ForeColour

				_ownerGrid.mGrid.Rows.Item(Index).DefaultCellStyle.BackColor = BackColour

				_ownerGrid.FillRowCells(Index, vals)

				Exit Do
			Loop
		End Sub

		Public Sub Clear()
			_ownerGrid.mGrid.Rows.Clear()
		End Sub

		Public ReadOnly Property Count() As Int32
			Get
				Do
					If _ownerGrid.mGrid.Rows.Count <= 0 Then Exit Do

					' The placeholder row shown when users may add rows is not counted; with 4
					' rows and the last a new row, Count is 3.
					If _ownerGrid.mGrid.Rows.Item(_ownerGrid.mGrid.Rows.Count - 1).IsNewRow Then
						Return _ownerGrid.mGrid.Rows.Count - 1
					End If

					Exit Do
				Loop

				' Reached when the grid is empty or has no placeholder row.
				Return _ownerGrid.mGrid.RowCount
			End Get
		End Property

		Public Sub New(Parent As uctGrid)
			Me._ownerGrid = Parent
		End Sub
	End Class

	Partial Public Class rowInfo
		Dim _parentGrid As uctGrid
		''' <summary>
		''' Fixed when built; inserting or removing earlier rows later makes it point at a different
		''' row.
		''' </summary>
		Dim _rowIndex As Int32

		Public Sub Remove()
			_parentGrid.mGrid.Rows.RemoveAt(_rowIndex)
		End Sub

		Public Property Visible() As Boolean
			Get
				Return _parentGrid.mGrid.Rows(_rowIndex).Visible
			End Get
			Set(ByVal value As Boolean)
				_parentGrid.mGrid.Rows(_rowIndex).Visible = value
			End Set
		End Property

		Public Sub SetValues(Tag As Object, ByVal ParamArray vals() As Object)
			Do
				If _parentGrid.mGrid.Columns.Count = 0 Then Exit Do

				CType(_parentGrid.mGrid.Rows(_rowIndex), DataGridViewBand).Tag = Tag

				_parentGrid.FillRowCells(_rowIndex, vals)

				Exit Do
			Loop
		End Sub

		Public Property Tag() As Object
			Get
				' An index at or past RowCount gives Nothing instead of throwing.
				If _rowIndex >= _parentGrid.mGrid.RowCount Then Return Nothing

				Return CType(_parentGrid.mGrid.Rows(_rowIndex), DataGridViewBand).Tag
			End Get
			Set(ByVal value As Object)
				If _rowIndex >= _parentGrid.mGrid.RowCount Then Return

				_parentGrid.mGrid.Rows(_rowIndex).Tag = value
			End Set
		End Property

		Public Property ForeColour As Color
			Get
				' The uctGrid indexer takes the column first; only column 0's colour is read.
				Return _parentGrid(0, _rowIndex).Style.ForeColor
			End Get
			Set(ByVal value As Color)
				For i As Int32 = 0 To _parentGrid.mGrid.ColumnCount - 1
					_parentGrid(i, _rowIndex).Style.ForeColor = value
				Next
			End Set
		End Property

		Public Property BackColour() As Color
			Get
				Return _parentGrid(0, _rowIndex).Style.BackColor
			End Get
			Set(ByVal value As Color)
				For i As Int32 = 0 To _parentGrid.mGrid.ColumnCount - 1
					_parentGrid(i, _rowIndex).Style.BackColor = value
				Next
			End Set
		End Property

		Public Sub New(Parent As uctGrid, RowIndex As Int32)
			Me._parentGrid = Parent
			Me._rowIndex = RowIndex
		End Sub
	End Class

	''' <summary>
	''' Writes vals into row RowIndex. With a row header shown, vals(0) fills the header and only
	''' vals(1) onward go to cells. For example, with 3 columns and 5 values, i runs 0 to 3; i = 3
	''' is skipped, so vals(4) is dropped.
	''' </summary>
	Private Sub FillRowCells(RowIndex As Int32, vals() As Object)
		Dim i As Int32, ColIndex As Int32
		Dim FirstItem As Int32 = 0

		' With no row header, every value goes to a cell, starting at column 0.
		If miRowHeaderWidth > 0 Then
			If vals.Length > 0 Then
				mGrid.Rows.Item(RowIndex).HeaderCell.Value = vals(0)
				FirstItem = 1
			End If
		End If

		For ColIndex = FirstItem To vals.Length - 1
			i = ColIndex - FirstItem

			If i < mGrid.ColumnCount Then
				Me(i, RowIndex).Value = vals(ColIndex)
			End If
		Next

		usrRefreshScrollbars()
	End Sub
End Class

End Namespace
