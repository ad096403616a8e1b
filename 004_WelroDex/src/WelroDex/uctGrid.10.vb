' Wraps one grid cell in uctGrid so callers can read and write its value, read-only state,
' selection, colours and tag without touching the DataGridView directly. Every property first
' resolves the cell through GetCell and quietly does nothing, or returns a default, when no cell
' is found. Value and ReadOnly also use the shared _grid, _columnInfos and the grid's colour
' fields, together with this cell's Row and Column.
Namespace WelroDex
Partial Public Class uctGrid
    Inherits UserControl

    Partial Public Class cellInfo

        ''' <summary>
        ''' Gets/Sets Content value
        ''' </summary>
        Property Value
            Get
                Dim v As Windows.Forms.DataGridViewCell
                v = GetCell()
                Dim s As Object

                ' allow for the row header column
                Dim x As Integer = 0
                ' When row headers are visible, Column is treated as one past the _columnInfos
                ' index, so x is subtracted; for example, Column 3 with headers shown reads
                ' _columnInfos(2).
                If _grid.RowHeadersVisible Then
                    x = 1
                End If

                ' With no cell, the getter returns Nothing rather than throwing.
                If v Is Nothing Then
                    s = Nothing
                ElseIf Column - x >= 0 Then
                    Dim [cType] As Integer = _columnInfos(Column - x).Type
                    Select Case [cType]
                        ' For column types 1, 2 and 3, empty edited text comes back as 0 instead
                        ' of an empty string.
                        Case 1, 2, 3
                            If v.EditedFormattedValue = "" Then
                                s = 0
                            Else
                                s = v.EditedFormattedValue
                            End If

                        Case Else
                            s = v.EditedFormattedValue
                    End Select

                Else
                    ' A negative Column - x is the row header position, which has no column info,
                    ' so the raw edited value is returned.
                    s = v.EditedFormattedValue
                End If

                ' EditedFormattedValue includes text still being typed in the editor, so the
                ' result can differ from the committed cell value.
                Return s
            End Get
            Set(ByVal value)
                Dim v As Windows.Forms.DataGridViewCell = GetCell()
                Dim d As Windows.Forms.DataGridViewComboBoxCell

                ' Setting a value on a missing cell is silently ignored.
                If v Is Nothing Then
                    Exit Property
                End If

                ' allow for the row header column
                Dim x As Integer = 0
                If _grid.RowHeadersVisible Then
                    x = 1
                End If

                Dim isCombo As Boolean = False
                If Column - x >= 0 Then
                    Dim [cType] As Integer = _columnInfos(Column - x).Type
                    If [cType] = enumType.COMBO Or [cType] = enumType.EDITABLE_COMBO Then
                        isCombo = True
                    End If
                End If

                If isCombo Then
                    ' The cast is sound because isCombo is set only for COMBO or EDITABLE_COMBO
                    ' columns.
                    d = v
                    If value Is Nothing Then
                        d.Value = ""
                    ElseIf d.Items.Contains(value) Then
                        d.Value = value
                    Else
                        d.Value = ""
                    End If
                Else
                    ' handle problem when removing cell from grid
                    If value IsNot Nothing Then
                        If TypeOf value Is DateTime Then
                            ' Dates are stored as day-month-year text with two-digit day and
                            ' month, so a later Get returns a string, not a DateTime.
                            v.Value = Format(CType(value, DateTime), "dd-MM-yyyy")
                        Else
                            v.Value = value
                        End If
                    Else
                        v.Value = value
                    End If
                End If

                ' If this cell is being edited, RefreshEdit reloads the editing control so it
                ' shows the new value instead of the stale text.
                If _grid.CurrentCell IsNot Nothing Then
                    If _grid.CurrentCell.RowIndex = Row AndAlso
                        _grid.CurrentCell.ColumnIndex = Column - x Then
                        _grid.RefreshEdit()
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Get/Set cell colours
        ''' </summary>
        Property [ReadOnly]() As Boolean
            Get
                Dim v As DataGridViewCell = GetCell()

                If v Is Nothing Then
                    Return False
                Else
                    Return v.ReadOnly
                End If

            End Get

            Set(value As Boolean)
                Dim v As DataGridViewCell = GetCell()

                If v IsNot Nothing Then
                    v.ReadOnly = value

                    ' Clearing read-only restores the striped colour by row parity: Row 4 gets
                    ' _evenRowColour and Row 3 gets _altRowColor.
                    If value Then
                        v.Style.BackColor = _readOnlyColor
                    ElseIf Row Mod 2 = 0 Then
                        v.Style.BackColor = _evenRowColour
                    Else
                        v.Style.BackColor = _altRowColor
                    End If
                End If

            End Set
        End Property
        ''' <summary>
        ''' Get/Set cell colours
        ''' </summary>
        WriteOnly Property [ReadOnly](ForeColour As Color, BackColour As Color) As Boolean
            Set(value As Boolean)
                ' This overload applies the given colours directly and does no row-parity
                ' striping, so clearing read-only here does not restore the row colour.
                Dim v As DataGridViewCell = GetCell()

                If v IsNot Nothing Then
                    v.ReadOnly = value
                    v.Style.ForeColor = ForeColour
                    v.Style.BackColor = BackColour
                End If

            End Set
        End Property

        ''' <summary>
        ''' Get/Set cell selection state
        ''' </summary>
        Property Selected() As Boolean
            Get
                Dim v As DataGridViewCell = GetCell()

                ' A missing cell reports as not selected.
                If v Is Nothing Then
                    Return False
                Else
                    Return v.Selected
                End If
            End Get

            Set(value As Boolean)
                Dim v As DataGridViewCell = GetCell()

                If v IsNot Nothing Then
                    v.Selected = value
                End If

            End Set
        End Property

        ''' <summary>
        ''' Get/Set cell foreground colour
        ''' </summary>
        Property ForeColour As Color
            Get
                Dim v As DataGridViewCell = GetCell()
                ' Assigning Nothing to a Color gives Color.Empty, which is what callers get when
                ' there is no cell.
                Dim retVal As Color = Nothing
                If v IsNot Nothing Then
                    retVal = v.Style.ForeColor
                End If
                Return retVal
            End Get
            Set(value As Color)
                Dim v As DataGridViewCell = GetCell()
                ' Button cells drawn with the default visual style ignore style colours, so
                ' switching to Flat makes the new colour show; TypeOf on Nothing is False, so a
                ' missing cell is safe here.
                If TypeOf v Is DataGridViewButtonCell Then
                    CType(v, DataGridViewButtonCell).FlatStyle = FlatStyle.Flat
                End If
                If v IsNot Nothing Then
                    v.Style.ForeColor = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Get/Set cell background colour
        ''' </summary>
        Property BackColour As Color
            Get
                Dim v As DataGridViewCell = GetCell()
                Dim retVal As Color = Nothing

                If v IsNot Nothing Then
                    retVal = v.Style.BackColor
                End If

                Return retVal
            End Get

            Set(value As Color)
                Dim v As DataGridViewCell = GetCell()
                ' A missing cell leaves nothing to colour.
                If v Is Nothing Then
                    Exit Property
                End If
                v.Style.BackColor = value
                ' As with ForeColour, the button cell must be Flat for the background colour to
                ' appear.
                If TypeOf v Is DataGridViewButtonCell Then
                    CType(v, DataGridViewButtonCell).FlatStyle = FlatStyle.Flat
                End If

            End Set
        End Property

        ''' <summary>
        ''' Get/Set cells Tag
        ''' </summary>
        Property Tag As Object
            Get
                Dim v As DataGridViewCell = GetCell()
                Dim u As Object = Nothing
                If v IsNot Nothing Then
                    u = v.Tag
                Else
                    ' A missing cell yields Nothing, the same result as a cell with no tag.
                    Return Nothing
                End If
                Return u
            End Get
            Set(value As Object)
                Dim v As DataGridViewCell = GetCell()
                If v IsNot Nothing Then
                    v.Tag = value
                End If
            End Set
        End Property

    End Class

End Class
End Namespace
