Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckAccruals
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvwAccruals = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.btnPrintAccruals = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lvwAccruals
        '
        Me.lvwAccruals.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader1})
        Me.lvwAccruals.FullRowSelect = True
        Me.lvwAccruals.HideSelection = False
        Me.lvwAccruals.Location = New System.Drawing.Point(12, 12)
        Me.lvwAccruals.MultiSelect = False
        Me.lvwAccruals.Name = "lvwAccruals"
        Me.lvwAccruals.Size = New System.Drawing.Size(434, 287)
        Me.lvwAccruals.TabIndex = 56
        Me.lvwAccruals.UseCompatibleStateImageBehavior = False
        Me.lvwAccruals.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Employee"
        Me.ColumnHeader2.Width = 128
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = ""
        Me.ColumnHeader3.Width = 132
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 114
        '
        'btnPrintAccruals
        '
        Me.btnPrintAccruals.Location = New System.Drawing.Point(272, 305)
        Me.btnPrintAccruals.Name = "btnPrintAccruals"
        Me.btnPrintAccruals.Size = New System.Drawing.Size(84, 23)
        Me.btnPrintAccruals.TabIndex = 58
        Me.btnPrintAccruals.Text = "&Print"
        Me.btnPrintAccruals.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(362, 305)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(84, 23)
        Me.btnClose.TabIndex = 59
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmCheckAccruals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(461, 343)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnPrintAccruals)
        Me.Controls.Add(Me.lvwAccruals)
        Me.Name = "frmCheckAccruals"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Accrual Entitlements"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents lvwAccruals As System.Windows.Forms.ListView
    Protected WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Protected WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Protected WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnPrintAccruals As System.Windows.Forms.Button
    Protected WithEvents btnClose As System.Windows.Forms.Button
End Class
End Namespace
