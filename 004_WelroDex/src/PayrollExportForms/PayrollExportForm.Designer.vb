Namespace PayrollExportForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PayrollExportForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents StatusProgressBar As System.Windows.Forms.ProgressBar
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.StatusProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'StatusProgressBar
        '
        Me.StatusProgressBar.Location = New System.Drawing.Point(12, 12)
        Me.StatusProgressBar.Name = "pbr"
        Me.StatusProgressBar.Size = New System.Drawing.Size(243, 24)
        Me.StatusProgressBar.TabIndex = 0
        Me.StatusProgressBar.UseWaitCursor = True
        '
        'PayrollExportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(264, 46)
        Me.ControlBox = False
        Me.Controls.Add(Me.StatusProgressBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exporting"
        Me.UseWaitCursor = True
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
