Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class uctDate
#Region " Windows Form Designer generated code "
    Inherits System.Windows.Forms.UserControl

    'uctDate overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DateText = New System.Windows.Forms.TextBox
        Me.DatePicker = New System.Windows.Forms.DateTimePicker
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DateText
        '
        Me.DateText.Dock = System.Windows.Forms.DockStyle.Left
        Me.DateText.Location = New System.Drawing.Point(0, 0)
        Me.DateText.Name = "txt"
        Me.DateText.Size = New System.Drawing.Size(74, 20)
        Me.DateText.TabIndex = 3
        '
        'DatePicker
        '
        Me.DatePicker.Dock = System.Windows.Forms.DockStyle.Left
        Me.DatePicker.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.DatePicker.Location = New System.Drawing.Point(74, 0)
        Me.DatePicker.Margin = New System.Windows.Forms.Padding(0)
        Me.DatePicker.Name = "dtp"
        Me.DatePicker.Size = New System.Drawing.Size(18, 20)
        Me.DatePicker.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DatePicker)
        Me.Panel1.Controls.Add(Me.DateText)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(94, 20)
        Me.Panel1.TabIndex = 4
        '
        'uctDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.MaximumSize = New System.Drawing.Size(0, 20)
        Me.MinimumSize = New System.Drawing.Size(94, 20)
        Me.Name = "uctDate"
        Me.Size = New System.Drawing.Size(94, 20)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

    Public WithEvents DateText As System.Windows.Forms.TextBox
    Public WithEvents DatePicker As System.Windows.Forms.DateTimePicker
    Public WithEvents Panel1 As System.Windows.Forms.Panel
End Class
End Namespace
