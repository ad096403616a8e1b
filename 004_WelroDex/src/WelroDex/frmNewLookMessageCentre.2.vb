' Sets the form's size to a fixed 1024 by 728 pixels, then calls LoadLists.
Namespace WelroDex
Partial Public Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form

    Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Size = New System.Drawing.Size(1024, 728)

        LoadLists()
    End Sub

End Class
End Namespace
