Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctSortedCombo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cboMain = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'cboMain
        '
        Me.cboMain.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMain.FormattingEnabled = True
        Me.cboMain.Location = New System.Drawing.Point(0, 0)
        Me.cboMain.Name = "cboMain"
        Me.cboMain.Size = New System.Drawing.Size(86, 21)
        Me.cboMain.TabIndex = 1
        '
        'uctSortedCombo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cboMain)
        Me.MaximumSize = New System.Drawing.Size(500, 50)
        Me.MinimumSize = New System.Drawing.Size(20, 21)
        Me.Name = "uctSortedCombo"
        Me.Size = New System.Drawing.Size(136, 21)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboMain As System.Windows.Forms.ComboBox

End Class
End Namespace
