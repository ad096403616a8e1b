Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewuctDate
    Inherits WelroDex.uctDate

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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

    Friend WithEvents ndtMain As WelroDex.NewDateTimePicker
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ndtMain = New WelroDex.NewDateTimePicker()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DateText
        '
        Me.DateText.Size = New System.Drawing.Size(151, 23)
        Me.DateText.Visible = False
        '
        'DatePicker
        '
        Me.DatePicker.Location = New System.Drawing.Point(151, 0)
        Me.DatePicker.Size = New System.Drawing.Size(0, 23)
        Me.DatePicker.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.None
        Me.Panel1.Size = New System.Drawing.Size(10, 10)
        Me.Panel1.Visible = False
        '
        'ndtMain
        '
        Me.ndtMain.AllowBlank = True
        Me.ndtMain.AutoSize = True
        Me.ndtMain.FirstDayOfWeek = 7
        Me.ndtMain.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ndtMain.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ndtMain.Location = New System.Drawing.Point(0, 0)
        Me.ndtMain.MaximumSize = New System.Drawing.Size(127, 30)
        Me.ndtMain.MinimumSize = New System.Drawing.Size(127, 30)
        Me.ndtMain.Name = "ndtMain"
        Me.ndtMain.Size = New System.Drawing.Size(127, 30)
        Me.ndtMain.Style = WelroDex.NewDateTimePicker.PickerStyle.DATE
        Me.ndtMain.TabIndex = 4
        Me.ndtMain.TabStop = False
        '
        'NewuctDate
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.ndtMain)
        Me.Font = New System.Drawing.Font("Arial", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MaximumSize = New System.Drawing.Size(0, 0)
        Me.MinimumSize = New System.Drawing.Size(0, 0)
        Me.Name = "NewuctDate"
        Me.Size = New System.Drawing.Size(151, 34)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.ndtMain, 0)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
