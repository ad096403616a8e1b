' Copies and displays details of the row selected in the list view, where each row's Tag holds a
' response and its third column holds content. The mouse-down handler records which button was
' pressed, and the double-click handler reads that to choose which of the two to use. The buttons
' each show a prompt when no row is selected.
Namespace WelroDex
Public Class frmDebugAPI

    ''' <summary>
    ''' Rewritten on every mouse press in the list, so it reflects the press that started the
    ''' double-click.
    ''' </summary>
    Private bLButtonDown As Boolean
    Private Sub lvwMain_DoubleClick(sender As Object, e As EventArgs) Handles lvwMain.DoubleClick
        If lvwMain.SelectedItems.Count <= 0 Then Exit Sub
        ' A left-button double-click copies and shows the Tag. Any other button uses the third
        ' column (index 2), copying it only when it is non-empty but always showing it.
        If Me.bLButtonDown Then
            My.Computer.Clipboard.SetText(lvwMain.SelectedItems(0).Tag)
            MsgBox(lvwMain.SelectedItems(0).Tag)
        Else
            If lvwMain.SelectedItems(0).SubItems(2).Text <> "" Then
                My.Computer.Clipboard.SetText(lvwMain.SelectedItems(0).SubItems(2).Text)
            End If
            MsgBox(lvwMain.SelectedItems(0).SubItems(2).Text)
        End If
    End Sub

    Private Sub lvwMain_MouseDown(sender As Object, e As MouseEventArgs) Handles lvwMain.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            bLButtonDown = True
        Else
            bLButtonDown = False
        End If
    End Sub

    Private Sub btnShowResp_Click(sender As Object, e As EventArgs) Handles btnShowResp.Click
        If Not lvwMain.SelectedItems.Count > 0 Then
            MsgBox("请先选择一行")
            Exit Sub
        End If
        My.Computer.Clipboard.SetText(lvwMain.SelectedItems(0).Tag)
        MsgBox(lvwMain.SelectedItems(0).Tag)
    End Sub

    Private Sub btnCopyResp_Click(sender As Object, e As EventArgs) Handles btnCopyResp.Click
        If Not lvwMain.SelectedItems.Count > 0 Then
            MsgBox("请先选择一行")
            Exit Sub
        End If
        My.Computer.Clipboard.SetText(lvwMain.SelectedItems(0).Tag)
    End Sub

    Private Sub btnCopyContent_Click(sender As Object, e As EventArgs) Handles btnCopyContent.Click
        If Not lvwMain.SelectedItems.Count > 0 Then
            MsgBox("请先选择一行")
            Exit Sub
        End If

        ' An empty third column clears the clipboard instead, because SetText rejects empty text.
        If lvwMain.SelectedItems(0).SubItems(2).Text = "" Then
            My.Computer.Clipboard.Clear()
            Exit Sub
        End If

        My.Computer.Clipboard.SetText(lvwMain.SelectedItems(0).SubItems(2).Text)

    End Sub
End Class
End Namespace
