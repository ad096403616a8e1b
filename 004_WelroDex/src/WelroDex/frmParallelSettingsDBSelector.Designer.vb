Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParallelSettingsDBSelector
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnMYOBSettings = New System.Windows.Forms.Button()
        Me.btnParallelMYOBSettings = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnMYOBSettings
        '
        Me.btnMYOBSettings.Location = New System.Drawing.Point(45, 22)
        Me.btnMYOBSettings.Name = "btnMYOBSettings"
        Me.btnMYOBSettings.Size = New System.Drawing.Size(162, 23)
        Me.btnMYOBSettings.TabIndex = 0
        Me.btnMYOBSettings.Text = "Serial Payroll Format"
        Me.btnMYOBSettings.UseVisualStyleBackColor = True
        '
        'btnParallelMYOBSettings
        '
        Me.btnParallelMYOBSettings.Location = New System.Drawing.Point(45, 65)
        Me.btnParallelMYOBSettings.Name = "btnParallelMYOBSettings"
        Me.btnParallelMYOBSettings.Size = New System.Drawing.Size(162, 23)
        Me.btnParallelMYOBSettings.TabIndex = 1
        Me.btnParallelMYOBSettings.Text = "Parallel Payroll Format"
        Me.btnParallelMYOBSettings.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(158, 123)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 135
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmParallelSettingsDBSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(245, 158)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnParallelMYOBSettings)
        Me.Controls.Add(Me.btnMYOBSettings)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmParallelSettingsDBSelector"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "What format do you want to update?"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents btnMYOBSettings As System.Windows.Forms.Button
    Protected WithEvents btnParallelMYOBSettings As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
