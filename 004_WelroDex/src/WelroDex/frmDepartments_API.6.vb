' Lets the user delete or edit the department selected in lvwDepartments, keeping the listview,
' the fgMain check columns and _comodFiles.Depts in step. Each listview index maps to the grid
' column at that index plus CheckColumnOffset, so both must keep the same order. Deleting runs
' through guards (employee rows checked, user access, confirmation) and exits at the first that
' fails. Editing opens a department dialog and copies its results back into the selected item's
' subitems and colours.
Namespace WelroDex
Partial Public Class frmDepartments_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All guards run before anything is removed. The grid column is removed while
    ''' SelectedIndices(0) still points at the department, before its listview item is removed.
    ''' </summary>
    Private Sub DeleteDepartmentClick(sender As Object, e As EventArgs)
        Dim _tempString As String = ""

        If Me.lvwDepartments.SelectedIndices.Count = 0 Then Exit Sub

        'Check there are not any employees using this department.

        For intRow = Me.fgMain.Rows.Fixed To Me.fgMain.Rows.Count - 1
            ' A checked cell means the row uses this department. For example, with an offset of 2,
            ' the department at listview index 1 is read from grid column 3.
            If fgMain.GetCellCheck(intRow, Me.lvwDepartments.SelectedIndices(0) + CheckColumnOffset) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                ' Builds a comma-separated list, so rows "A" and "B" give "A, B".
                If _tempString <> "" Then
                    _tempString = _tempString & ", "
                End If
                _tempString &= fgMain.Rows(intRow)(SortColumnIndex).ToString
            End If
        Next

        ' A non-empty list means at least one row still uses the department, so deletion is
        ' refused and the rows are named.
        If _tempString <> "" Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(328786) & lvwDepartments.SelectedItems(0).Text & CStr(ResolveResourceObject(328964)) & _tempString, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        'Check that no user has access to this department.

        If IsDepartmentAccessible(lvwDepartments.SelectedItems(0).Text) Then
            ' Only the message differs between the two cases; both stop the deletion.
            If AppSettings.ControlHelpers.CaptureInProgress Then
                MessageBox.Show(Me, CStr(ResolveResourceObject(329002)), CStr(ResolveResourceObject(329286)), MessageBoxButtons.OK)
            Else
                MessageBox.Show(Me, StringTable.StringTable.GetMessageText(329324), CStr(ResolveResourceObject(329286)), MessageBoxButtons.OK)
            End If
            Exit Sub
        End If

        ' DefaultButton2 makes Cancel the default, so pressing Enter does not delete.
        Dim tempResult As DialogResult = MessageDialogs.MessageBoxCompat.ShowMessage(Me, CStr(ResolveResourceObject(329618)) & lvwDepartments.SelectedItems(0).Text & CStr(ResolveResourceObject(327046)), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2, Nothing)
        If tempResult = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        'Remove the department column from the grid.

        fgMain.Cols.Remove(Me.lvwDepartments.SelectedIndices(0) + CheckColumnOffset)

        ' The name is saved here because SelectedItems is empty once the item is removed.
        Dim strDepartment As String = lvwDepartments.SelectedItems(0).Text

        'Remove from the department listview.

        lvwDepartments.SelectedItems(0).Remove()

        ' Only the first entry with a matching name is removed. Exit For also stops the loop
        ' before it reads indices shifted by RemoveAt.
        For intPosition = 0 To _comodFiles.Depts.Items.Count - 1
            If _comodFiles.Depts.Items(intPosition).Name = strDepartment Then

                _comodFiles.Depts.Items.RemoveAt(intPosition)
                Exit For

            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True at the first user whose accessible list contains the exact name, and False when
    ''' there are no users.
    ''' </summary>
    Private Function IsDepartmentAccessible(strDepartment As String) As Boolean
        For intUser = 0 To _comodFiles.Access.Users.Count - 1
            If _comodFiles.Access.Users(intUser).AccessibleDepartments.Count > 0 Then
                If _comodFiles.Access.Users(intUser).AccessibleDepartments.Contains(strDepartment) Then
                    Return True
                End If
            End If
        Next

        Return False
    End Function

    Private Sub EditDepartmentClick(sender As Object, e As EventArgs)
        'Start by creating a new department form.

        Dim _newDepartmentForm As frmCreateDepartment

        If Me.lvwDepartments.SelectedItems.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No Department Selected for Editing.", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        Else
            If AppSettings.ControlHelpers.CaptureInProgress Then
                ' Both dialog types take the same arguments and are used through the
                ' frmCreateDepartment variable.
                _newDepartmentForm = New frmNewLookCreateDepartment(Me.lvwDepartments, True, True, GetTrackCatNames(), GetParallelTrackCatNames(), IncludeMyobJobColumn, IncludeParallelMyobColumn)
            Else
                _newDepartmentForm = New frmCreateDepartment(Me.lvwDepartments, True, True, GetTrackCatNames(), GetParallelTrackCatNames(), IncludeMyobJobColumn, IncludeParallelMyobColumn)
            End If
        End If

        Try
        _newDepartmentForm.ShowDialog(Me)

        ' On cancel nothing is updated; the Finally block still disposes the dialog.
        If _newDepartmentForm.Cancelled = True Then Exit Sub

        'Update the listview items.

        If IncludeMyobJobColumn = True Then
            Me.lvwDepartments.SelectedItems(0).SubItems(1).Text = _newDepartmentForm.MYOBJob
        End If

        If IncludeParallelMyobColumn = True Then
            ' With both job columns the parallel value goes in subitem 2; with only this column it
            ' goes in subitem 1.
            Me.lvwDepartments.SelectedItems(0).SubItems(If(IncludeMyobJobColumn = True, 2, 1)).Text = _newDepartmentForm.ParallelMYOBJob
        End If

        'Find the ratio and maximum hours columns by their header text.

        Dim intRatioCol As Integer = -1
        ' The columns are found by header text, so their positions need not be fixed.
        Dim intMaxHoursCol As Integer = -1

        For intCol = 0 To Me.lvwDepartments.Columns.Count - 1
            If Me.lvwDepartments.Columns(intCol).Text = StringTable.StringTable.GetMessageText(326802) Then
                intRatioCol = intCol
            ElseIf Me.lvwDepartments.Columns(intCol).Text = StringTable.StringTable.GetMessageText(326816) Then
                intMaxHoursCol = intCol
            End If
        Next

        If _comodFiles.GarviDex.ShowRatios = True Then
            ' Ratio and maximum hours are written only when their features are enabled and
            ' departments are not centrally controlled.
            If _comodFiles.Depts.CentralControl = False Then
                Me.lvwDepartments.SelectedItems(0).SubItems(intRatioCol).Text = CStr(_newDepartmentForm.Ratio)
            End If
        End If

        If _comodFiles.GlobalSettings.Roster.EnableAlertForMaxDeptHours = True Then
            If _comodFiles.Depts.CentralControl = False Then
                Me.lvwDepartments.SelectedItems(0).SubItems(intMaxHoursCol).Text = CStr(_newDepartmentForm.MaxHours)
            End If
        End If

        'Update the colours of the selected department.

        Me.lvwDepartments.SelectedItems(0).BackColor = _newDepartmentForm.BackColour
        Me.lvwDepartments.SelectedItems(0).ForeColor = _newDepartmentForm.ForeColour
        Finally
            _newDepartmentForm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Only hides the roster-by-department checkbox; derived forms can override this.
    ''' </summary>
    Protected Overridable Sub DisableDepartmentEditing()
        Me.chkRosterByDept.Visible = False
    End Sub
End Class
End Namespace
