''' <summary>
''' Double-clicking a list row copies its Tag text to the clipboard, then shows it in a message box.
''' </summary>
Public Class frmDebug

    Private Sub lvwMain_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwMain.DoubleClick
        ' Skips double-clicks with nothing selected, where SelectedItems(0) would throw.
        If Me.lvwMain.SelectedItems.Count > 0 Then
            My.Computer.Clipboard.SetText(Me.lvwMain.SelectedItems(0).Tag)
            MsgBox(Me.lvwMain.SelectedItems(0).Tag)
        End If
    End Sub


End Class
