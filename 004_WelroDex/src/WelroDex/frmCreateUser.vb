' Builds a fixed-size dialog entirely in code. The constructor creates, positions and adds every
' control. The OK handler checks the input before it sets DialogResult, which is what closes a
' form shown with ShowDialog. When a check fails, the dialog stays open and focus moves to the
' field at fault. After ShowDialog returns, the caller reads the values through the Friend text
' boxes.
Namespace WelroDex
''' <summary>
''' Asks for a new user's name and password, typed twice. OK closes with DialogResult.OK only when a
''' name is given and both passwords match. The new-look form
''' (frmNewLookCreateUser) hides these controls behind its own.
''' </summary>
Public Class frmCreateUser
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtPasswordConf As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtPasswordConf = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        ' Layout is held off while many properties change. ResumeLayout and PerformLayout at the
        ' end then lay the form out once.
        Me.SuspendLayout()
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.txtUsername.Location = New System.Drawing.Point(120, 12)
        Me.txtUsername.Size = New System.Drawing.Size(180, 20)
        Me.txtPassword.Location = New System.Drawing.Point(120, 38)
        Me.txtPassword.Size = New System.Drawing.Size(180, 20)
        ' Masks the typed characters. The confirmation box gets the same masking so the two boxes
        ' look alike.
        Me.txtPassword.UseSystemPasswordChar = True
        Me.txtPasswordConf.Location = New System.Drawing.Point(120, 64)
        Me.txtPasswordConf.Size = New System.Drawing.Size(180, 20)
        Me.txtPasswordConf.UseSystemPasswordChar = True
        Me.btnOK.Location = New System.Drawing.Point(144, 96)
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.Text = "OK"
        Me.btnCancel.Location = New System.Drawing.Point(225, 96)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Text = "Cancel"
        Me.ClientSize = New System.Drawing.Size(312, 133)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtUsername)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtPasswordConf)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        ' Enter clicks btnOK, which has no DialogResult of its own, so Enter also goes through the
        ' checks in btnOK_Click. Esc clicks btnCancel.
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Trim makes a name of only spaces count as empty. For example, "   " becomes "", so the
        ' dialog stays open.
        If txtUsername.Text.Trim() = "" Then
            txtUsername.Focus()
        ElseIf txtPassword.Text <> txtPasswordConf.Text Then
            txtPasswordConf.Focus()
            ' Selecting the whole confirmation lets the next keystrokes replace it rather than
            ' append to it.
            txtPasswordConf.SelectAll()
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
