Namespace ClientControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ButtonListPanel
    Inherits UserControl

    'Design vars
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        SuspendLayout()
        ' 
        ' ButtonListPanel
        ' 
        AutoScaleDimensions = New SizeF(9.0F, 18.0F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.White
        DoubleBuffered = True
        Font = New Font("Segoe UI", 9.749999F, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        Margin = New Padding(4)
        MaximumSize = New Size(3840, 40)
        MinimumSize = New Size(375, 40)
        Name = "ButtonListPanel"
        Size = New Size(375, 40)
        ResumeLayout(False)
    End Sub

    'Auto-generated function
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
