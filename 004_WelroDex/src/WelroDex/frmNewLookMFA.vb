Namespace WelroDex
''' <summary>
''' Asks for the 6-digit code of the user's authenticator app. With ReturnCodeOnly the code is just
''' handed back in retCode (for a call that needs it, such as clearing a key); otherwise the code is
''' sent to the API for an MFA token, which is kept in the location settings when the user asks to
''' be remembered. retCancelled stays True unless a code was accepted.
''' </summary>
Public Class frmNewLookMFA

    Public retCancelled As Boolean = True
    Public retCode As String = ""

    Private ReadOnly _email As String
    Private ReadOnly _password As String
    Private ReadOnly _returnCodeOnly As Boolean

    Public Sub New(ByVal Email As String, ByVal Password As String, ByVal ReturnCodeOnly As Boolean)
        MyBase.New()
        InitializeComponent()
        _email = Email
        _password = Password
        _returnCodeOnly = ReturnCodeOnly
        nckRememberMe.Visible = Not ReturnCodeOnly
    End Sub

    Private Sub nbtOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles nbtOK.Click
        Dim code As String = ntbCode.Text.Trim
        If code.Length <> 6 OrElse Not code.All(AddressOf Char.IsDigit) Then
            ntbCode.Focus()
            ntbCode.SelectAll()
            Exit Sub
        End If

        If _returnCodeOnly Then
            retCode = code
            retCancelled = False
            Me.Close()
            Exit Sub
        End If

        Dim token As New MFAToken
        Dim message As String = ""
        Dim success As Boolean
        Using wo As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            success = SecurityUtilsv2_0.modAPISecurityv2_0.CreateMFAToken(BridaToAPIv2_0, _email, _password, code, nckRememberMe.Checked, token.Token, token.UTCExpiry, message)
        End Using

        If Not success Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, message, MsgBoxStyle.OkOnly, Nothing)
            ntbCode.Text = ""
            ntbCode.Focus()
            Exit Sub
        End If

        If nckRememberMe.Checked Then
            ReadLocationSettings()
            _comodFiles.AppCredentials(_email) = token
            WriteLocationSettings()
        End If
        retCode = code
        retCancelled = False
        Me.Close()
    End Sub

    Private Sub nbtCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles nbtCancel.Click
        Me.Close()
    End Sub

End Class
End Namespace
