Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStaffSelectExport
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
        Me.lvwStaff = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.fbdMain = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkSelectUnselectAll = New System.Windows.Forms.CheckBox()
        Me.chkExportToFile = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lvwStaff
        '
        Me.lvwStaff.CheckBoxes = True
        Me.lvwStaff.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvwStaff.HideSelection = False
        Me.lvwStaff.Location = New System.Drawing.Point(12, 36)
        Me.lvwStaff.Name = "lvwStaff"
        Me.lvwStaff.Size = New System.Drawing.Size(478, 402)
        Me.lvwStaff.TabIndex = 0
        Me.lvwStaff.UseCompatibleStateImageBehavior = False
        Me.lvwStaff.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = StringTable.StringTable.GetMessageText(272256)
        Me.ColumnHeader1.Width = 274
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = StringTable.StringTable.GetMessageText(433360)
        Me.ColumnHeader2.Width = 192
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(415, 445)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(334, 445)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(75, 23)
        Me.btnExport.TabIndex = 2
        Me.btnExport.Text = "Export"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'chkSelectUnselectAll
        '
        Me.chkSelectUnselectAll.AutoSize = True
        Me.chkSelectUnselectAll.Checked = True
        Me.chkSelectUnselectAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSelectUnselectAll.Location = New System.Drawing.Point(22, 12)
        Me.chkSelectUnselectAll.Name = "chkSelectUnselectAll"
        Me.chkSelectUnselectAll.Size = New System.Drawing.Size(123, 17)
        Me.chkSelectUnselectAll.TabIndex = 3
        Me.chkSelectUnselectAll.Text = StringTable.StringTable.GetMessageText(433442)
        Me.chkSelectUnselectAll.UseVisualStyleBackColor = True
        '
        'chkExportToFile
        '
        Me.chkExportToFile.AutoSize = True
        Me.chkExportToFile.Location = New System.Drawing.Point(388, 12)
        Me.chkExportToFile.Name = "chkExportToFile"
        Me.chkExportToFile.Size = New System.Drawing.Size(84, 17)
        Me.chkExportToFile.TabIndex = 4
        Me.chkExportToFile.Text = "Export to File"
        Me.chkExportToFile.UseVisualStyleBackColor = True
        '
        'frmStaffSelectExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(502, 478)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkExportToFile)
        Me.Controls.Add(Me.chkSelectUnselectAll)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lvwStaff)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStaffSelectExport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Staff to Export"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents lvwStaff As System.Windows.Forms.ListView
    Protected WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Protected WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnClose As System.Windows.Forms.Button
    Protected WithEvents btnExport As System.Windows.Forms.Button
    Protected WithEvents fbdMain As System.Windows.Forms.FolderBrowserDialog
    Protected WithEvents chkSelectUnselectAll As System.Windows.Forms.CheckBox
    Protected WithEvents chkExportToFile As System.Windows.Forms.CheckBox
End Class
End Namespace
