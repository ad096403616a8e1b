' Relays edits, row changes, combo text and background painting from the inner grid mGrid to this
' control's own events. The field msCellValue links the two edit handlers: the dirty-state handler
' stores the new value there, and the end-edit handler later compares the edited cell text against
' it. The combo handlers keep mGrid.msComboText equal to the text in the open editable combo box.
Namespace WelroDex
Partial Public Class uctGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Only combo and checkbox columns are compared here. A changed value is stored in msCellValue
    ''' and raised as (old, new). If a listener sets the flag, the edit is cancelled and nothing is
    ''' committed.
    ''' </summary>
    Private Sub mGrid_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.mGrid.IsCurrentCellDirty Then
            Dim t As Boolean
            Select Case Me.mGrid.mColInfo(mGrid.CurrentCell.ColumnIndex).Type
                Case enumType.COMBO
                    Dim v2 As String = CStr(Me.mGrid.CurrentCell.Value)
                    Dim s As String = CStr(Me.mGrid.CurrentCell.EditedFormattedValue)
                    If v2 <> s Then
                        msCellValue = s
                        t = False
                        RaiseEvent usrCellValueChanged(Me.mGrid.CurrentCell.ColumnIndex, Me.mGrid.CurrentCell.RowIndex, v2, s, t)
                        If t Then
                            Me.mGrid.CancelEdit()
                            Return
                        End If
                    End If
                Case enumType.CHECKBOX
                    Dim v As Boolean = CBool(mGrid.CurrentCell.Value)
                    Dim vVar As Boolean = CBool(mGrid.CurrentCell.EditedFormattedValue)
                    If v <> vVar Then
                        msCellValue = CStr(vVar)
                        t = False
                        RaiseEvent usrCellValueChanged(mGrid.CurrentCell.ColumnIndex, mGrid.CurrentCell.RowIndex, CStr(v), CStr(vVar), t)
                        If t Then
                            mGrid.CancelEdit()
                            Return
                        End If
                    End If
            End Select
            ' Committing on the dirty change makes a ticked box or a chosen combo item take effect
            ' at once, not when the cell is left. Columns of any other type also commit here.
            Me.mGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' This handler raises msCellValue first and the edited text second. If a listener sets the
    ''' flag, the cell value is reset to msCellValue. For example, a combo cell changed from "A" to
    ''' "B" already set msCellValue to "B", so "B" = "B" here and no second event is raised.
    ''' </summary>
    Private Sub mGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim oldvalueAsString As String
        Dim t As Boolean

        ' Checks for -1 before that index is used into mColInfo below.
        If Me.mGrid.CurrentCell.ColumnIndex = -1 Then Return
        ' The dirty-state handler has already raised and committed checkbox changes.
        If Me.mGrid.mColInfo(Me.mGrid.CurrentCell.ColumnIndex).Type = enumType.CHECKBOX Then Return
        If Me.mGrid.mColInfo(Me.mGrid.CurrentCell.ColumnIndex).Type = enumType.EDITABLE_COMBO Then
            ' This runs before the edited value is read at the next step.
            Me.mGrid.AddEditingItemToComboListIfRequired(False)
        End If

        oldvalueAsString = CStr(mGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue)
        If oldvalueAsString <> msCellValue Then
            t = False
            RaiseEvent usrCellValueChanged(e.ColumnIndex, e.RowIndex, msCellValue, oldvalueAsString, t)
            If t Then
                mGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = msCellValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' DropDown style lets the user type into an editable combo, with suggestions drawn from the
    ''' list items. msComboText is seeded with the starting text.
    ''' </summary>
    Private Sub mGrid_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        Dim cb As ComboBox

        If Me.mGrid.mColInfo(mGrid.CurrentCell.ColumnIndex).Type = enumType.EDITABLE_COMBO Then
            cb = CType(e.Control, ComboBox)
            If Not cb Is Nothing Then
                cb.DropDownStyle = ComboBoxStyle.DropDown
                cb.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                cb.AutoCompleteSource = AutoCompleteSource.ListItems
                Me.mGrid.msComboText = cb.Text

                ' The editing control can be reused between edits. Removing each handler before
                ' adding it keeps KeyUp and SelectedIndexChanged from firing twice.
                Try
                    RemoveHandler cb.KeyUp, AddressOf Me.EditableCombo_KeyUp
                Catch ex As Exception
                End Try
                AddHandler cb.KeyUp, AddressOf Me.EditableCombo_KeyUp
                RemoveHandler cb.SelectedIndexChanged, AddressOf Me.EditableCombo_SelectedIndexChanged
                AddHandler cb.SelectedIndexChanged, AddressOf Me.EditableCombo_SelectedIndexChanged
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates msComboText on every key release, so typed text is kept even when it matches no
    ''' item.
    ''' </summary>
    Private Sub EditableCombo_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Me.mGrid.msComboText = CType(sender, ComboBox).Text
    End Sub

    Private Sub EditableCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.mGrid.msComboText = CType(sender, ComboBox).Text
    End Sub

    ''' <summary>
    ''' Listeners are asked only while the grid holds focus. Setting Cancel keeps the user on the
    ''' current row.
    ''' </summary>
    Private Sub mGrid_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs)
        Dim Cancel As Boolean

        If Me.mGrid.ContainsFocus Then
            Cancel = False
            RaiseEvent usrRowLeaving(Me, e.ColumnIndex, e.RowIndex, Cancel)
            e.Cancel = Cancel
        End If
    End Sub

    ''' <summary>
    ''' Widens a combo column's drop-down to fit its longest item. For example, a widest item of
    ''' 80.3 px rounds up to 81, giving a width of 81 + 6 + 15 = 102. A column with no items keeps
    ''' its width.
    ''' </summary>
    Private Sub DefaultGrid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim col As DataGridViewComboBoxColumn
        If TypeOf Me.mGrid.Columns.Item(e.ColumnIndex) Is DataGridViewComboBoxColumn Then
            col = CType(Me.mGrid.Columns(e.ColumnIndex), DataGridViewComboBoxColumn)

            Dim c As Integer = 0
            Dim max As Integer = 0
            Dim val As Object
            If col.Items.Count > 0 Then
                Dim g As Graphics
                g = Me.mGrid.CreateGraphics
                For Each val In col.Items
                    c = System.Convert.ToInt32(Math.Ceiling(g.MeasureString(CStr(val), Me.Font).Width))
                    If c > max Then
                        max = c
                    End If
                Next
                g.Dispose()

                col.DropDownWidth = max + 6 + 15
            End If
        End If
    End Sub

    ''' <summary>
    ''' Forwards the painting to listeners, which set Handled to take over drawing the background.
    ''' </summary>
    Private Sub mGrid_InterceptPaintBackground(ByVal gfx As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal gridBounds As System.Drawing.Rectangle, ByRef Handled As Boolean) Handles mGrid.InterceptPaintBackground
        RaiseEvent PaintBackground(gfx, clipBounds, gridBounds, Handled)
    End Sub

End Class
End Namespace
