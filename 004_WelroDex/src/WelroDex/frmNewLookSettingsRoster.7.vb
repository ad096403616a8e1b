' Event handlers for a roster settings form that keep dependent controls consistent as the user
' changes options. They add or remove a sorting choice, show or hide checkboxes based on exact
' combo-box text and department settings, and clear options that depend on others. A select-all
' checkbox and the pay group list update each other, detaching their handlers while doing so to
' avoid feedback loops. Two publish checkboxes are kept mutually exclusive.
Namespace WelroDex
Partial Public Class frmNewLookSettingsRoster
    Inherits System.Windows.Forms.Form

#Region "Handles"

    Private Sub EnsureDefaultRoleItem(sender As Object, e As System.EventArgs)
        Dim index As Integer
        ' IndexOf returns -1 when the message text for id 619120 is not listed, so the option is
        ' added at most once and removed only if present.
        index = ncoSorting.Items.IndexOf(StringTable.StringTable.GetMessageText(619120))

        If nckDayByDay(False) Then
            If index = -1 Then
                ncoSorting.Items.Add(StringTable.StringTable.GetMessageText(619120))
            End If
        ElseIf index <> -1 Then
            ncoSorting.Items.RemoveAt(index)
            ' If the removed option was still the combo's text, selection falls back to the first
            ' item.
            If ncoSorting.Text = StringTable.StringTable.GetMessageText(619120) Then
                ncoSorting.SelectedIndex = 0
            End If
        End If

        If Not nckDayByDay(False) Then
            nckDetailed.Checked = False
        End If
    End Sub

    Private Sub UpdateOnlyStartAndEndState(sender As Object, e As System.EventArgs)
        ' The checkbox shows only on an exact, case-sensitive match of this text.
        nckOnlyStartAndEnd.Visible = ncoCompact.Text = "Only Show Start and End Times"
    End Sub

    Private Sub UpdateDeptVisibility(sender As Object, e As System.EventArgs)
        ' nckDeptsAlpha is shown only when departments are in use with at least one item and the
        ' sorting text equals one of two exact strings.
        If _comodFiles.Depts.Use = True AndAlso _comodFiles.Depts.Items.Count > 0 Then

            If Not ncoSorting.Text = "Dept Title in Top Right Hand Corner" Then
                nckDeptsAlpha.Visible = If(ncoSorting.Text = "Departmental Information", True, False)
            Else
                nckDeptsAlpha.Visible = True
            End If
        Else
            nckDeptsAlpha.Visible = False
        End If
    End Sub

    Private Sub UpdateBreaksCheckState(sender As Object, e As System.EventArgs)
        nckBreaksInsteadOfDepts.Visible = If(_comodFiles.Depts.Use = True AndAlso _comodFiles.Depts.Items.Count > 0 AndAlso Not ncoBreaks.Text = "Group Break Times Only", True, False)
    End Sub

    Private Sub ResetBudgetCheckByDepartment(sender As Object, e As System.EventArgs)
        If Not nckSetBudget(False) Then
            nckBudgetCheckByDepartment.Checked = False
        End If
    End Sub

    Private Sub grdSCDeptEmails_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        grdSCDeptEmails.AutoSizeCols()
    End Sub

    Private Sub UpdateEmailPushEnabled(sender As Object, e As System.EventArgs)
        nchkSCUseDeptsEmail.Enabled = nchkSendEmailOrPush(False)
    End Sub

    Private Sub OnDeptEmailCellChanging(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs)
        ' Edits in the Email column are cancelled. If no such column exists, IndexOf gives -1 and
        ' nothing is blocked.
        If e.Col = grdSCDeptEmails.Cols.IndexOf("Email") Then e.Cancel = True
    End Sub

    Private Sub SyncPayGroupSelections(sender As Object, e As System.EventArgs)
        Dim i As Integer
        ' Detaching the handler stops each item's change from calling OnPayGroupItemChecked, which
        ' would otherwise reset select-all mid-loop.
        RemoveHandler lvPaygroups.ItemChecked, AddressOf OnPayGroupItemChecked
        For i = 0 To lvPaygroups.Items.Count - 1
            lvPaygroups.Items(i).Checked = nchkSelectAllPayGroups.Checked
        Next
        AddHandler lvPaygroups.ItemChecked, AddressOf OnPayGroupItemChecked
    End Sub

    Private Sub OnPayGroupItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        Dim Items As Integer
        Dim x As Integer
        Dim AllChecked As Boolean

        ' With three pay groups, checking the last unchecked one ticks select-all. Unchecking any
        ' item clears it without scanning the list.
        If e.Item.Checked = True Then
            Items = lvPaygroups.Items.Count - 1

            AllChecked = True
            For x = 0 To Items
                If Not lvPaygroups.Items(x).Checked = True Then
                    AllChecked = False
                    Exit For
                End If

            Next

            SetSelectAllPayGroups(AllChecked)
        Else
            Call SetSelectAllPayGroups(False)

        End If

    End Sub

    Private Sub SetSelectAllPayGroups(ByVal a As Boolean)
        ' Detached so that setting select-all here does not call SyncPayGroupSelections and
        ' overwrite every item's check.
        RemoveHandler nchkSelectAllPayGroups.CheckedChanged, AddressOf SyncPayGroupSelections
        nchkSelectAllPayGroups.Checked = a
        AddHandler nchkSelectAllPayGroups.CheckedChanged, AddressOf SyncPayGroupSelections
    End Sub

    Private Sub UncheckSelectedCheckBox(sender As Object, e As System.EventArgs) Handles nchkFirstPubasChange.CheckedChanged
        ' Together with UpdatePublishWarning, whichever box is checked last clears the other. The
        ' cleared box's own handler then sees it unchecked and does nothing, so no loop occurs.
        If nchkFirstPubasChange.Checked = True AndAlso nchkCompareLveTpl.Checked = True Then
            nchkCompareLveTpl.Checked = False
        End If
    End Sub

    Private Sub UpdatePublishWarning(sender As Object, e As System.EventArgs)
        If nchkCompareLveTpl.Checked = True AndAlso nchkFirstPubasChange.Checked = True Then
            nchkFirstPubasChange.Checked = False
        End If
    End Sub

#End Region

End Class
End Namespace
