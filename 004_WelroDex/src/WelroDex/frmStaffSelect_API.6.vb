' Keeps a staff list view's checkboxes and a Select All checkbox in step, and builds a pay-group
' filter from a checklist combo box. Checking Select All sets every list item, and each item
' change works out again whether Select All should show as checked. In the pay-group checklist,
' item 0 drives all the other items, and the checked names are gathered into PayGroupFilter before
' DoPayGroupFiltering runs. Handlers are detached while the code changes these controls itself, so
' the change does not re-enter them.
Namespace WelroDex
Partial Public Class frmStaffSelect_API
    Inherits System.Windows.Forms.Form


    Private Sub UpdateSelectAllState(sender As Object, e As ItemCheckedEventArgs)
        ' If any item within the list is unchecked then uncheck the Select All checkbox
        Dim totalItems As Integer = lvwStaff.Items.Count - 1
        ' Stops at the first unchecked item; with an empty list the loop never runs and
        ' IsSelectingAll keeps its prior value.
        For checkItem As Integer = 0 To totalItems
            If Not lvwStaff.Items.Item(checkItem).Checked Then
                IsSelectingAll = False
                Exit For
            Else
                IsSelectingAll = True
            End If
        Next

        ' Detached so that setting the checkbox below does not run OnSelectAllCheckedChanged,
        ' which would force every item to match; for example, unchecking one item would uncheck
        ' all of them.
        RemoveHandler chkSelectAll.CheckedChanged, AddressOf OnSelectAllCheckedChanged
        If IsSelectingAll Then
            chkSelectAll.Checked = True
        Else
            chkSelectAll.Checked = False
        End If
        AddHandler chkSelectAll.CheckedChanged, AddressOf OnSelectAllCheckedChanged
    End Sub

    Private Sub OnSelectAllCheckedChanged(sender As Object, e As EventArgs)
        If chkSelectAll.Checked Then
            ' Select all the items
            Dim totalItems As Integer = lvwStaff.Items.Count - 1

            For checkItem As Integer = 0 To totalItems
                lvwStaff.Items.Item(checkItem).Checked = True
            Next
        Else
            Dim totalItems As Integer = lvwStaff.Items.Count - 1

            For checkItem As Integer = 0 To totalItems
                lvwStaff.Items.Item(checkItem).Checked = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' ItemCheck is raised before the new state is applied, so CheckedItems still holds the old
    ''' state, and the clicked item is added or removed by hand from e.NewValue.
    ''' </summary>
    Private Sub OnPayGroupItemCheck(sender As Object, e As ItemCheckEventArgs)
        If e.Index = 0 Then
            RemoveHandler UctComboboxChecklist1.ItemCheck, AddressOf OnPayGroupItemCheck

            Dim total = UctComboboxChecklist1.Items.Count - 1

            For i As Integer = 1 To total
                ' CBool gives True for Checked and False for Unchecked.
                UctComboboxChecklist1.SetItemChecked(i, CBool(e.NewValue))
            Next

            AddHandler UctComboboxChecklist1.ItemCheck, AddressOf OnPayGroupItemCheck

            PayGroupFilter.Clear()

            If e.NewValue = CheckState.Checked Then
                Dim totalChecked = UctComboboxChecklist1.CheckedItems.Count - 1
                For i As Integer = 0 To totalChecked
                    If Not PayGroupFilter.Contains(UctComboboxChecklist1.CheckedItems.Item(i).ToString) Then
                        PayGroupFilter.Add(UctComboboxChecklist1.CheckedItems.Item(i).ToString)
                    End If
                Next
            End If
        Else
            PayGroupFilter.Clear()

            Dim totalChecked = UctComboboxChecklist1.CheckedItems.Count - 1
            For i As Integer = 0 To totalChecked
                If i <> e.Index OrElse e.Index <> 0 Then
                    If Not PayGroupFilter.Contains(UctComboboxChecklist1.CheckedItems.Item(i).ToString) Then
                        PayGroupFilter.Add(UctComboboxChecklist1.CheckedItems.Item(i))
                    End If
                End If
            Next

            If e.Index <> 0 AndAlso e.NewValue = CheckState.Checked Then
                If Not PayGroupFilter.Contains(UctComboboxChecklist1.Items.Item(e.Index).ToString) Then
                    PayGroupFilter.Add(UctComboboxChecklist1.Items.Item(e.Index))
                End If
            ElseIf e.Index <> 0 AndAlso e.NewValue = CheckState.Unchecked Then
                PayGroupFilter.Remove(UctComboboxChecklist1.Items.Item(e.Index).ToString)
            End If
        End If

        DoPayGroupFiltering("")
    End Sub

End Class
End Namespace
