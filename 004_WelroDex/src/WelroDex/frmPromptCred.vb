Namespace WelroDex
''' <summary>
''' Asks for the user ID and password of a payroll system before the program connects to it. The
''' caller reads retCancelled, retUserID and retPassword after ShowDialog.
''' </summary>
Public Class frmPromptCred

    Public retUserID As String = ""
    Public retPassword As String = ""
    Public retCancelled As Boolean = True

    Public Sub New(ByVal PayrollFormat As enmPayrollFormat)
        MyBase.New()
        InitializeComponent()
        Me.Text = PayrollFormat.ToString.Replace("_", " ")
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        retUserID = txtUserID.Text
        retPassword = txtPassword.Text
        retCancelled = False
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        retCancelled = True
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
