' Dialog that collects a job level name and an age-based flag. OK validates the name, copies the
' inputs into the public ret fields and closes the form; Cancel closes without setting them, so
' callers read the fields after the form closes.
Namespace WelroDex
Public Class frmPayLevelsCreate
    Public retName As String
    Public retAgeBased As Boolean
    Public retCancelled As Boolean

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim msg As String

        ' A blank or whitespace-only name is rejected and the form stays open, but the stored name
        ' keeps its untrimmed text.
        If txtName.Text.Trim = "" Then
            msg = "Please enter a job level name"
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        retName = txtName.Text
        retAgeBased = chkAgeBased.Checked

        retCancelled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmPayLevelsCreate_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Dim frm As Form
        frm = Me
        ' Reapplies skinning and screen fitting on every key release, the same call made at load.
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim frm As Form

        ' Skipped in the designer so skinning runs only at runtime.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Exit Sub
        End If
        frm = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

    Private Sub frmPayLevelsCreate_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        txtName.Focus()
    End Sub
End Class
End Namespace
