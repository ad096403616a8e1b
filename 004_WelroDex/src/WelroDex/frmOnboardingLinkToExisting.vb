' Dialog that asks for an API key and links it to the current session user's account through the
' main module's API object. On success it reports the result and closes with OK; on failure it
' shows the returned message and stays open.
Namespace WelroDex
Public Class frmOnboardingLinkToExisting

    Private Sub frmOnboardingLinkToExisting_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        ColorImaging.UiHelpers.IsRunningInDesigner(Me)
    End Sub

    Private Sub frmOnboardingLinkToExisting_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Skinning and screen fitting run only at runtime, so the form designer still shows the
        ' raw layout.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        ' DialogResult is set before Close, so the caller sees Cancel.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnLink_Click(sender As System.Object, e As System.EventArgs) Handles btnLink.Click
        Dim strOutputMessage As String

        ' Only a completely empty box is rejected; spaces-only input still goes to the link call.
        If txtAPIKey.Text <> "" Then
            strOutputMessage = ""
            ' The sandbox flag and the session username come from shared state, not from this
            ' form.
            If _comodMain.BridaToAPIv2_0.LinkToExistingFlareAccount(_comodMain.UseFlareSandbox, _
                                                                     Cloud.Session.modSession.Username, _
                                                                     txtAPIKey.Text, _
                                                                     strOutputMessage) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Success! API Key is linked to your BridaTo Cloud Roster account.", MsgBoxStyle.OkOnly, Nothing)
                Close()
                DialogResult = Windows.Forms.DialogResult.OK
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, strOutputMessage, MsgBoxStyle.OkOnly, Nothing)
            End If
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please enter your API Key.", MsgBoxStyle.OkOnly, Nothing)
            ' Focus returns to the key box so the user can type the key straight away.
            txtAPIKey.Focus()
        End If
    End Sub

End Class
End Namespace
