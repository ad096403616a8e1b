Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportSelect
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
        Me.btnTABS = New System.Windows.Forms.Button()
        Me.btnMYOB = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnBulkImport = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnTABS
        '
        Me.btnTABS.Location = New System.Drawing.Point(27, 71)
        Me.btnTABS.Name = "btnTABS"
        Me.btnTABS.Size = New System.Drawing.Size(223, 24)
        Me.btnTABS.TabIndex = 1
        Me.btnTABS.Text = "Import Staff from TABS3"
        Me.btnTABS.UseVisualStyleBackColor = True
        '
        'btnMYOB
        '
        Me.btnMYOB.Location = New System.Drawing.Point(27, 25)
        Me.btnMYOB.Name = "btnMYOB"
        Me.btnMYOB.Size = New System.Drawing.Size(223, 23)
        Me.btnMYOB.TabIndex = 0
        Me.btnMYOB.Text = "Import Staff from MYOB"
        Me.btnMYOB.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(175, 143)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnBulkImport
        '
        Me.btnBulkImport.Location = New System.Drawing.Point(27, 101)
        Me.btnBulkImport.Name = "btnBulkImport"
        Me.btnBulkImport.Size = New System.Drawing.Size(223, 24)
        Me.btnBulkImport.TabIndex = 3
        Me.btnBulkImport.Text = "Bulk Import Staff"
        Me.btnBulkImport.UseVisualStyleBackColor = True
        Me.btnBulkImport.Visible = False
        '
        'frmImportSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 178)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnBulkImport)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnMYOB)
        Me.Controls.Add(Me.btnTABS)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Flexi Import From MYOB"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnTABS As System.Windows.Forms.Button
    Friend WithEvents btnMYOB As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBulkImport As System.Windows.Forms.Button
End Class
End Namespace
