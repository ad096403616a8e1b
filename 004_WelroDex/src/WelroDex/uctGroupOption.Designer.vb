Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctGroupOption
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.radMain = New System.Windows.Forms.RadioButton
        Me.grpMain = New System.Windows.Forms.GroupBox
        Me.SuspendLayout()
        '
        'radMain
        '
        Me.radMain.AutoSize = True
        Me.radMain.Location = New System.Drawing.Point(10, 0)
        Me.radMain.Name = "radMain"
        Me.radMain.Size = New System.Drawing.Size(90, 17)
        Me.radMain.TabIndex = 3
        Me.radMain.TabStop = True
        Me.radMain.Text = ""
        Me.radMain.UseVisualStyleBackColor = True
        '
        'grpMain
        '
        Me.grpMain.Location = New System.Drawing.Point(0, 2)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(310, 156)
        Me.grpMain.TabIndex = 4
        Me.grpMain.TabStop = False
        '
        'uctGroupOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.radMain)
        Me.Controls.Add(Me.grpMain)
        Me.Name = "uctGroupOption"
        Me.Size = New System.Drawing.Size(310, 158)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents radMain As System.Windows.Forms.RadioButton
    Public WithEvents grpMain As System.Windows.Forms.GroupBox

End Class
End Namespace
