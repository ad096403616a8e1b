' The constructor lays out the four controls by hand and, when an address is being changed, fills
' the box with it. Enter and Esc press OK and Cancel. btnOK_Click trims the text and asks
' EmailInUse, which passes over the entry holding the current address, so keeping or recasing
' one's own address is accepted. Setting DialogResult is what ends the modal dialog. A refused
' address leaves the form open with its text selected for retyping.
Namespace WelroDex
''' <summary>
''' Asks the user-access screen for the e-mail address of a user to add, or the new address of the
''' user being changed. OK closes only with an address that holds an @ and that no other user in the
''' list has; retCancelled stays True otherwise.
''' </summary>
Public Class frmAccess_API_AddUser
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label

    Public retCancelled As Boolean = True
    Public retEmail As String = ""

    Private ReadOnly _users As List(Of frmAccess_API.UserInfo)
    Private ReadOnly _currentEmail As String

    Public Sub New(ByVal Users As List(Of frmAccess_API.UserInfo), ByVal ChangingEmail As Boolean, ByVal CurrentEmail As String)
        MyBase.New()
        ' A Nothing list is treated as empty, so every address then passes the uniqueness test.
        _users = If(Users, New List(Of frmAccess_API.UserInfo))
        ' Outside a change the current address is blank, which leaves the box empty and turns off
        ' the self-skip in EmailInUse.
        _currentEmail = If(ChangingEmail, CurrentEmail, "")

        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(12, 15)
        Me.lblEmail.Text = "E-mail"
        Me.txtEmail.Location = New System.Drawing.Point(80, 12)
        Me.txtEmail.Size = New System.Drawing.Size(240, 20)
        Me.txtEmail.Text = _currentEmail
        Me.btnOK.Location = New System.Drawing.Point(164, 44)
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.Text = "OK"
        Me.btnCancel.Location = New System.Drawing.Point(245, 44)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Text = "Cancel"
        Me.ClientSize = New System.Drawing.Size(332, 81)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' True when another user in the list already has this address (compared without case).
    ''' </summary>
    Private Function EmailInUse(ByVal Email As String) As Boolean
        For Each user As frmAccess_API.UserInfo In _users
            If user Is Nothing OrElse user.Email Is Nothing Then Continue For
            If String.Equals(user.Email.Trim(), _currentEmail.Trim(), StringComparison.OrdinalIgnoreCase) AndAlso _currentEmail <> "" Then Continue For
            ' Email comes in already trimmed from btnOK_Click, so only the stored addresses are
            ' trimmed here.
            If String.Equals(user.Email.Trim(), Email, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim email As String = txtEmail.Text.Trim()
        ' OrElse stops at the first failing test, so EmailInUse scans the list only for a
        ' non-blank address holding an @; e.g. "bob" is refused without a scan.
        If email = "" OrElse Not email.Contains("@") OrElse EmailInUse(email) Then
            txtEmail.Focus()
            txtEmail.SelectAll()
            Exit Sub
        End If
        retEmail = email
        retCancelled = False
        ' The results are set before DialogResult so the caller can read them once ShowDialog
        ' returns.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Esc reaches here too, because this button is the form's CancelButton.
        retCancelled = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
