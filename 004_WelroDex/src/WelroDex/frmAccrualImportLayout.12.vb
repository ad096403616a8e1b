' Handles the dialog's buttons: cancel closes it with a Cancel result, and both import and
' validate convert the named file into the grid when a file name is given, otherwise building the
' import layout.
Namespace WelroDex
Partial Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

    Private Shared Instance As frmAccrualImportLayout

    Private Sub OnCancelClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Setting DialogResult before closing lets a ShowDialog caller read Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub OnImportClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If txtFileName.Text <> "" Then
            ConvertFileToGrid()
        Else
            BuildImportLayout()
        End If
    End Sub

    Private Sub OnValidateClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If txtFileName.Text = "" Then
            BuildImportLayout()
        Else
            ConvertFileToGrid()
        End If
    End Sub

End Class
End Namespace
