Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctGroupCheck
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
        Me.grpMain = New System.Windows.Forms.GroupBox()
        Me.chkMain = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'grpMain
        '
        Me.grpMain.Location = New System.Drawing.Point(0, 1)
        Me.grpMain.Name = "grpMain"
        Me.grpMain.Size = New System.Drawing.Size(324, 188)
        Me.grpMain.TabIndex = 6
        Me.grpMain.TabStop = False
        '
        'chkMain
        '
        Me.chkMain.AutoSize = True
        Me.chkMain.Location = New System.Drawing.Point(10, 0)
        Me.chkMain.Name = "chkMain"
        Me.chkMain.Size = New System.Drawing.Size(81, 17)
        Me.chkMain.TabIndex = 0
        Me.chkMain.Text = "Drug Testing"
        Me.chkMain.UseVisualStyleBackColor = True
        '
        'uctGroupCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkMain)
        Me.Controls.Add(Me.grpMain)
        Me.Name = "uctGroupCheck"
        Me.Size = New System.Drawing.Size(324, 189)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents grpMain As System.Windows.Forms.GroupBox
    Public WithEvents chkMain As System.Windows.Forms.CheckBox

End Class
End Namespace
