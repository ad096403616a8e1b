Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookMFA
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NewLabel1 = New NewLabel()
        Me.ntbCode = New NewTextBox()
        Me.nckRememberMe = New NewCheckBox()
        Me.nbtOK = New NewButton()
        Me.nbtCancel = New NewButton()
        Me.SuspendLayout()
        '
        'NewLabel1
        '
        Me.NewLabel1.AutoSize = True
        Me.NewLabel1.Location = New System.Drawing.Point(20, 20)
        Me.NewLabel1.Name = "NewLabel1"
        Me.NewLabel1.TabIndex = 0
        Me.NewLabel1.Text = "Code"
        '
        'ntbCode
        '
        Me.ntbCode.Location = New System.Drawing.Point(20, 45)
        Me.ntbCode.MaxLength = 6
        Me.ntbCode.Name = "ntbCode"
        Me.ntbCode.Size = New System.Drawing.Size(200, 26)
        Me.ntbCode.TabIndex = 1
        '
        'nckRememberMe
        '
        Me.nckRememberMe.Location = New System.Drawing.Point(20, 85)
        Me.nckRememberMe.Name = "nckRememberMe"
        Me.nckRememberMe.Size = New System.Drawing.Size(240, 30)
        Me.nckRememberMe.TabIndex = 2
        Me.nckRememberMe.Text = "Remember me"
        '
        'nbtOK
        '
        Me.nbtOK.Location = New System.Drawing.Point(60, 130)
        Me.nbtOK.Name = "nbtOK"
        Me.nbtOK.Size = New System.Drawing.Size(90, 32)
        Me.nbtOK.TabIndex = 3
        Me.nbtOK.Text = "OK"
        '
        'nbtCancel
        '
        Me.nbtCancel.Location = New System.Drawing.Point(160, 130)
        Me.nbtCancel.Name = "nbtCancel"
        Me.nbtCancel.Size = New System.Drawing.Size(90, 32)
        Me.nbtCancel.TabIndex = 4
        Me.nbtCancel.Text = "Cancel"
        '
        'frmNewLookMFA
        '
        Me.AcceptButton = Me.nbtOK
        Me.CancelButton = Me.nbtCancel
        Me.ClientSize = New System.Drawing.Size(280, 180)
        Me.Controls.Add(Me.NewLabel1)
        Me.Controls.Add(Me.ntbCode)
        Me.Controls.Add(Me.nckRememberMe)
        Me.Controls.Add(Me.nbtOK)
        Me.Controls.Add(Me.nbtCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNewLookMFA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents ntbCode As NewTextBox
    Friend WithEvents nckRememberMe As NewCheckBox
    Friend WithEvents nbtOK As NewButton
    Friend WithEvents nbtCancel As NewButton
End Class
End Namespace
