' Offers the ways to publish a roster, enabling each button from the shared roster publish
' setting. Each choice opens its dialog modally and then closes this form, whatever the outcome.
Namespace WelroDex
Public Class frmPublish
    Private Sub frmPublish_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Email is enabled only for EMAIL; Internet is enabled for any option except NO_PUBLISH,
        ' so EMAIL enables both.
        btnEmail.Enabled = (_comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.EMAIL)
        btnSMS.Enabled = True
        btnInternet.Enabled = Not (_comodFiles.GlobalSettings.Roster.Publish = modEnums.enmRosterPublishOptions.NO_PUBLISH)
    End Sub

    Private Sub frmPublish_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim frm As Form = Me
        Call Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnEmail_Click(sender As Object, e As EventArgs) Handles btnEmail.Click
        Using f As New frmEmailRosters_API
            f.ShowDialog(Me)
        End Using
        Me.Close()
    End Sub

    Private Sub btnSMS_Click(sender As Object, e As EventArgs) Handles btnSMS.Click
        If _comodFiles.GarviDex.SMS.Enabled = False Then
            ' DefaultButton2 makes No the default, so pressing Enter declines enabling SMS.
            If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "SMS not enabled. Do you wish to enable now?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Nothing) = DialogResult.Yes Then
                Try
                    ' Any failure to launch the address built from the assembly name is caught and
                    ' reported instead of being raised.
                    System.Diagnostics.Process.Start("http://" & My.Application.Info.AssemblyName & "/")
                Catch
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Could not access Internet.", MsgBoxStyle.OkOnly, Nothing)
                End Try
            End If
        Else
            Using fSms As New frmSMS()
                fSms.ShowDialog(Me)
            End Using
        End If
        ' Runs after every branch, including a declined prompt.
        Me.Close()

    End Sub

    Private Sub btnInternet_Click(sender As Object, e As EventArgs) Handles btnInternet.Click
        Dim frm As frmInternetRosterPortal
        If modSportal.SitePortalIsLive(modSportal.SiteCodeForSportal()) = False Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Your site has not setup it's Web Roster service and payment for it yet.", MsgBoxStyle.OkOnly, Nothing)
            Me.Close()
            Exit Sub
        End If

        frm = New frmInternetRosterPortal()
        ' If the portal form is already disposed once constructed, it is never shown and this
        ' dialog just closes.
        If frm.IsDisposed = True Then
            Me.Close()
            Exit Sub
        End If
        ' Finally disposes the portal form even if ShowDialog throws.
        Try
            frm.ShowDialog(Me)
        Finally
            frm.Dispose()
        End Try
        Me.Close()

    End Sub
End Class
End Namespace
