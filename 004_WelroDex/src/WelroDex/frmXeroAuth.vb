' Collects a typed code from the user and hands it back through public fields: retCancelled stays
' True unless a non-blank entry is accepted, in which case retAuthCode holds the trimmed text. The
' caller sets Authorisation and Incorrect before showing the form, since they choose the
' blank-entry message and the error label. Both the OK button and Enter in the text box go through
' OK_Button.
Namespace WelroDex
Public Class frmXeroAuth

    Public retAuthCode As String = ""
    Public retCancelled As Boolean = True
    Public Authorisation As Boolean = True
    Public Incorrect As Boolean = False

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        If AppSettings.ControlHelpers.CaptureInProgress Then

            ' When a capture is in progress, the alternative panel fills the form and each listed
            ' control is replaced by its counterpart on that panel.
            AppSettings.ControlHelpers.ReplaceTitleBar(Me)

            pnlold.Visible = False
            nlpnlNew.Visible = True
            nlpnlNew.Dock = DockStyle.Fill

            AppSettings.ControlHelpers.ReplaceControl(txtOAuth, nltxtOAuth)
            AppSettings.ControlHelpers.ReplaceControl(chkStayAuthed, nlchkStayAuthed)
            AppSettings.ControlHelpers.ReplaceControl(btnOK, nlbtnOK)
            AppSettings.ControlHelpers.ReplaceControl(btnCancel, nlbtnClose)
            AppSettings.ControlHelpers.ReplaceControl(Label1, NewLabel1)

            Me.Height = 300
        Else

            pnlold.Dock = DockStyle.Fill
            nlpnlNew.Visible = False
        End If

    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click


        OK_Button()


    End Sub

    Private Sub txtOAuth_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtOAuth.KeyPress

        If e.KeyChar = Chr(Keys.Enter) Then
            OK_Button()
        End If


    End Sub

    Private Sub OK_Button()

        ' Whitespace-only input counts as blank: a message is shown, focus returns to the box, and
        ' the form stays open with retCancelled unchanged.
        If txtOAuth.Text.Trim = "" Then

            If Authorisation Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(240198), MsgBoxStyle.OkOnly, Nothing)
            Else
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(240294), MsgBoxStyle.OkOnly, Nothing)
            End If
            txtOAuth.Focus()
            Exit Sub

        End If

        retCancelled = False

        retAuthCode = txtOAuth.Text.Trim

        Me.Close()

    End Sub

    Private Sub frmXeroAuth_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        If Me.Parent Is Nothing Then Me.CenterToScreen()
        ' Incorrect is read only at load, so setting it after the form is shown does not change
        ' the label here.
        _lblError.Visible = Incorrect
    End Sub
End Class
End Namespace
