' Builds in code a small fixed dialog with one masked password box and OK and Cancel buttons.
' Neither button checks the input, so OK returns whatever was typed, an empty string included, and
' the caller reads txtPassword after ShowDialog returns.
Namespace WelroDex
''' <summary>
''' Password prompt: OK closes with DialogResult.OK and the typed text left in txtPassword, Cancel with
''' DialogResult.Cancel. The new-look form (frmNewLookEngPassword) hides these controls behind its own.
''' </summary>
Public Class frmEngPass
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox

    Public Sub New()
        MyBase.New()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        ' Layout is suspended until ResumeLayout and PerformLayout run at the end, so the property
        ' changes cause one layout.
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.txtPassword.Location = New System.Drawing.Point(90, 12)
        Me.txtPassword.Size = New System.Drawing.Size(180, 20)
        Me.txtPassword.UseSystemPasswordChar = True
        Me.btnOK.Location = New System.Drawing.Point(114, 44)
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.Text = "OK"
        Me.btnCancel.Location = New System.Drawing.Point(195, 44)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Text = "Cancel"
        Me.ClientSize = New System.Drawing.Size(282, 81)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        ' Enter clicks OK and Esc clicks Cancel, so both keys go through the handlers below.
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Nothing here looks at the text. Any check on the password has to happen after ShowDialog
        ' returns.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
