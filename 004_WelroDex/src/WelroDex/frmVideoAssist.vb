Namespace WelroDex
Public Class frmVideoAssist
    Private Sub tvwHelp_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvwHelp.NodeMouseClick
        ' Nodes whose tag is empty or Nothing open nothing, since VB compares Nothing as equal to
        ' an empty string.
        If e.Node.Tag = "" Then Exit Sub
        ' The tag is passed to the shell, so it opens in the system's default handler, not in the
        ' embedded browser.
        Process.Start(e.Node.Tag)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Returns the embedded browser to a fixed page and swaps from the video panel back to the
        ' selection panel.
        broMain.Url = New Uri("https://www.youtube.com/user/BridaTo")
        pnlVideo.Visible = False
        pnlSelect.Visible = True

    End Sub

    Private Sub btnRestart_Click(sender As Object, e As EventArgs) Handles btnRestart.Click
        ' Reloads the selected node's tag in the embedded browser, so it needs a selected node
        ' whose tag forms a valid URI.
        broMain.Url = New Uri(tvwHelp.SelectedNode.Tag)
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()

    End Sub

    Private Sub btnUserManual_Click(sender As Object, e As EventArgs) Handles btnUserManual.Click
        ' Opened externally through the shell, like the other help links.
        System.Diagnostics.Process.Start("http://www.bridato.com/wp-content/uploads/2017/12/Cloud_User_Manual_Web.pdf")

    End Sub

    Private Sub btnRemoteSupport_Click(sender As Object, e As EventArgs) Handles btnRemoteSupport.Click
        Process.Start("https://www.bridato.com/#videos")
    End Sub
End Class
End Namespace
