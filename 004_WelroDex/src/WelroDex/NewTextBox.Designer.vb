Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewTextBox
    Inherits System.Windows.Forms.TextBox

    'Control overrides dispose to clean up the component list.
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
        Me.C1TextBox1 = New C1.Win.C1Input.C1TextBox()
        CType(Me.C1TextBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1TextBox1
        '
        Me.C1TextBox1.AutoSize = False
        Me.C1TextBox1.BorderColor = System.Drawing.Color.LightGray
        Me.C1TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.C1TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1TextBox1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.C1TextBox1.Location = New System.Drawing.Point(0, 0)
        Me.C1TextBox1.Name = Replace("TÝýeGët.RMìñ¡Är§dýO¢nlõ", "Ýýe", Chr(120))
        Me.C1TextBox1.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.C1TextBox1.Size = New System.Drawing.Size(158, 33)
        Me.C1TextBox1.TabIndex = 0
        Me.C1TextBox1.Tag = Nothing
        Me.C1TextBox1.VerticalAlign = C1.Win.C1Input.VerticalAlignEnum.Center
        '
        'Me
        ' 
        Me.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Controls.Add(Me.C1TextBox1)
        Me.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ReadOnly = True
        Me.Size = New System.Drawing.Size(158, 33)
        Me.TabStop = False
        CType(Me.C1TextBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents C1TextBox1 As C1.Win.C1Input.C1TextBox
End Class
End Namespace
