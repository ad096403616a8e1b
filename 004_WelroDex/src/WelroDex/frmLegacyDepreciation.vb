' Dialog where Yes means the user switched to the new look, saved to the machine settings with a
' reminder shown, and No means the user kept the legacy look.
Namespace WelroDex
Public Class frmLegacyDepreciation

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub btnUpgrade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpgrade.Click
        ' Settings are reloaded first so the flag is set on current values before they are written
        ' back.
        _comodSerialise.ReadMachineSettings()
        _comodFiles.Machine.UseNewLook = True
        _comodSerialise.WriteMachineSettings()

        ' The caller sees Yes once the reminder is dismissed and the form closes.
        Me.DialogResult = Windows.Forms.DialogResult.Yes

        MessageDialogs.MessageBoxCompat.ShowMessage(Me, My.Resources.Msg_NewLook_Reminder, MsgBoxStyle.OkOnly, Nothing)

        Me.Close()
    End Sub

    Private Sub frmLegacyDepreciation_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

End Class
End Namespace
