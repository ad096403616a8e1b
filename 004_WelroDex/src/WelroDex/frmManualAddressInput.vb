' Dialog where the user types an address and a coordinate string; clicking OK copies both text
' boxes into public fields for the caller to read after the dialog closes.
Namespace WelroDex
Public Class frmManualAddressInput
    Public mAddress As String
    Public mCoordinates As String

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Skips skinning at design time, so the form designer does not run screen-fitting code.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If
        Dim frm As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' These fields are only assigned here, so after Cancel they keep their earlier values, or
        ' Nothing if OK was never clicked.
        mAddress = txtAddress.Text
        mCoordinates = txtLatLong.Text
        ' Setting DialogResult closes a dialog shown with ShowDialog and returns this result to
        ' the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
