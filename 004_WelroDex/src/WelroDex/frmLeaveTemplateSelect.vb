' Builds a fixed dialog in code with a drop-down list of roles and OK and Close buttons. The
' constructor only stores the role list. LoadRoles copies it into cmbLeaveType when the form loads
' and preselects the first entry. OK copies the combo's text into SelectedRole, and Close clears
' it, so after ShowDialog the caller checks DialogResult and reads SelectedRole.
Namespace WelroDex
''' <summary>
''' Asks which role the leave shifts of a shift template go under (frmLeaveSpecific). The roles are
''' put in the combo at Load, so a new-look form that swaps in its own combo after the constructor
''' gets them too; OK keeps the chosen role in SelectedRole.
''' </summary>
Public Class frmLeaveTemplateSelect
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents cmbLeaveType As System.Windows.Forms.ComboBox
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents bClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Kept from the constructor until Load, when LoadRoles reads it.
    ''' </summary>
    Private ReadOnly _roles As List(Of String)

    Public Property SelectedRole As String = ""

    Public Sub New(ByVal RoleList As List(Of String))
        MyBase.New()
        ' A Nothing list becomes an empty one, so the loop in LoadRoles runs zero times and the
        ' combo stays empty.
        _roles = If(RoleList, New List(Of String))
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.cmbLeaveType = New System.Windows.Forms.ComboBox()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.bClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(12, 40)
        Me.lblWarning.AutoSize = True
        Me.lblWarning.Location = New System.Drawing.Point(12, 12)
        ' DropDownList allows no typing, so Text is always one of the listed roles, or "" when
        ' nothing is selected.
        Me.cmbLeaveType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLeaveType.Location = New System.Drawing.Point(12, 62)
        Me.cmbLeaveType.Size = New System.Drawing.Size(291, 24)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 95)
        Me.OkButton.Location = New System.Drawing.Point(147, 124)
        Me.OkButton.Size = New System.Drawing.Size(75, 25)
        Me.OkButton.Text = "OK"
        ' The button carries its own Cancel result, so a click closes the dialog. Esc, through
        ' CancelButton, does the same.
        Me.bClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bClose.Location = New System.Drawing.Point(228, 124)
        Me.bClose.Size = New System.Drawing.Size(75, 25)
        Me.bClose.Text = "Close"
        Me.ClientSize = New System.Drawing.Size(315, 161)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.cmbLeaveType)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.bClose)
        Me.Controls.Add(Me.Label1)
        Me.AcceptButton = Me.OkButton
        Me.CancelButton = Me.bClose
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub LoadRoles(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Clearing first means the combo ends up holding exactly _roles, whatever items it had
        ' before Load.
        cmbLeaveType.Items.Clear()
        For Each role As String In _roles
            cmbLeaveType.Items.Add(role)
        Next
        ' With roles present, the first is preselected, so OK at once returns a role. With an
        ' empty list, SelectedIndex stays -1 and OK sets SelectedRole to "".
        If cmbLeaveType.Items.Count > 0 Then cmbLeaveType.SelectedIndex = 0
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        SelectedRole = cmbLeaveType.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub bClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bClose.Click
        ' Cleared so that a cancelled dialog never reports a role chosen before.
        SelectedRole = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
