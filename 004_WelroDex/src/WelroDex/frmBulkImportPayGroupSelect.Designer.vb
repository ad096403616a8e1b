Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBulkImportPayGroupSelect
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.grdStaff = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.cbPayGroups = New System.Windows.Forms.ComboBox()
        Me.lblPayGroup = New System.Windows.Forms.Label()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdStaff
        '
        Me.grdStaff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdStaff.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.grdStaff.Location = New System.Drawing.Point(12, 34)
        Me.grdStaff.Name = "grdStaff"
        Me.grdStaff.Rows.DefaultSize = 19
        Me.grdStaff.Size = New System.Drawing.Size(776, 372)
        Me.grdStaff.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(713, 415)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(632, 415)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'cbPayGroups
        '
        Me.cbPayGroups.FormattingEnabled = True
        Me.cbPayGroups.Location = New System.Drawing.Point(207, 7)
        Me.cbPayGroups.Name = "cbPayGroups"
        Me.cbPayGroups.Size = New System.Drawing.Size(121, 21)
        Me.cbPayGroups.TabIndex = 3
        '
        'lblPayGroup
        '
        Me.lblPayGroup.AutoSize = True
        Me.lblPayGroup.Location = New System.Drawing.Point(52, 10)
        Me.lblPayGroup.Name = "lblPayGroup"
        Me.lblPayGroup.Size = New System.Drawing.Size(127, 13)
        Me.lblPayGroup.TabIndex = 4
        Me.lblPayGroup.Text = "Select Original Pay Group"
        '
        'frmBulkImportPayGroupSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblPayGroup)
        Me.Controls.Add(Me.cbPayGroups)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grdStaff)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBulkImportPayGroupSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Oes You Want To Change The Pay Group?"
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents grdStaff As C1.Win.C1FlexGrid.C1FlexGrid
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents cbPayGroups As System.Windows.Forms.ComboBox
    Protected WithEvents lblPayGroup As System.Windows.Forms.Label
End Class
End Namespace
