' Checks the layout, prepares its grid, then saves it; the form reports success and closes only if
' both validation and saving succeed.
Namespace WelroDex
Partial Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

    Private Sub ConfirmLayout(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ValidateLayout() Then
            PrepLayoutGrid()
            ' A failed save leaves the form open with no OK result.
            If Not SaveLayoutInfo() Then Exit Sub
            Global.MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Layout Saved Successfully", MsgBoxStyle.OkOnly, Nothing)
            ' The caller reads this OK result once the form closes.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
End Class
End Namespace
