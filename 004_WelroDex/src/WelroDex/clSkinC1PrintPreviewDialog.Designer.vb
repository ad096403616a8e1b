Namespace WelroDex
Partial Class clSkinC1PrintPreviewDialog
    Inherits C1.Win.C1Preview.C1PrintPreviewDialog

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        CType(Me.PrintPreviewControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PrintPreviewControl.PreviewPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.ClientSize = New System.Drawing.Size(961, 543)
        Me.Name = "Report Preview"
        Me.PrintPreviewControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrintPreviewControl.Location = New System.Drawing.Point(0, 0)
        Me.PrintPreviewControl.Name = "PrintPreviewControl"
        Me.PrintPreviewControl.PreviewPane.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrintPreviewControl.PreviewPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrintPreviewControl.PreviewPane.IntegrateExternalTools = True
        Me.PrintPreviewControl.PreviewPane.Location = New System.Drawing.Point(177, 0)
        Me.PrintPreviewControl.PreviewPane.Name = "PreviewPane"
        Me.PrintPreviewControl.PreviewPane.Size = New System.Drawing.Size(784, 496)
        Me.PrintPreviewControl.PreviewPane.TabIndex = 0
        Me.PrintPreviewControl.Size = New System.Drawing.Size(961, 543)
        Me.PrintPreviewControl.TabIndex = 0
        Me.PrintPreviewControl.Text = "C1PrintPreviewControl1"
        CType(Me.PrintPreviewControl.PreviewPane, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PrintPreviewControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
