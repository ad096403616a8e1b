' Dialog form that returns OK through its button and applies skinning and screen fitting when it
' loads.
Namespace WelroDex
Public Class frmDatePicker

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Set before closing so that a ShowDialog caller receives OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmDatePicker_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
