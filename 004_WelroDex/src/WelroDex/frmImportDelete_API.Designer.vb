Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportDelete_API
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnSelNone = New System.Windows.Forms.Button()
        Me.lvwStaff = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.btnSelAll = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblInstruct = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(362, 385)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnSelNone
        '
        Me.btnSelNone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelNone.Location = New System.Drawing.Point(93, 385)
        Me.btnSelNone.Name = "btnSelNone"
        Me.btnSelNone.Size = New System.Drawing.Size(75, 23)
        Me.btnSelNone.TabIndex = 42
        Me.btnSelNone.Text = "Clear all"
        Me.btnSelNone.UseVisualStyleBackColor = True
        '
        'lvwStaff
        '
        Me.lvwStaff.CheckBoxes = True
        Me.lvwStaff.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader1, Me.ColumnHeader4, Me.ColumnHeader2, Me.ColumnHeader5})
        Me.lvwStaff.FullRowSelect = True
        Me.lvwStaff.Location = New System.Drawing.Point(12, 70)
        Me.lvwStaff.MultiSelect = False
        Me.lvwStaff.Name = "lvwStaff"
        Me.lvwStaff.Size = New System.Drawing.Size(506, 309)
        Me.lvwStaff.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvwStaff.TabIndex = 43
        Me.lvwStaff.UseCompatibleStateImageBehavior = False
        Me.lvwStaff.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Dept"
        Me.ColumnHeader3.Width = 105
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "External Code"
        Me.ColumnHeader1.Width = 61
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Surname"
        Me.ColumnHeader4.Width = 101
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "First Name"
        Me.ColumnHeader2.Width = 99
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Pay Group"
        Me.ColumnHeader5.Width = 115
        '
        'btnSelAll
        '
        Me.btnSelAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSelAll.Location = New System.Drawing.Point(12, 385)
        Me.btnSelAll.Name = "btnSelAll"
        Me.btnSelAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelAll.TabIndex = 41
        Me.btnSelAll.Text = "Select all"
        Me.btnSelAll.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(443, 385)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 44
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblInstruct
        '
        Me.lblInstruct.BackColor = System.Drawing.Color.White
        Me.lblInstruct.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblInstruct.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstruct.Location = New System.Drawing.Point(0, 0)
        Me.lblInstruct.Name = "lblInstruct"
        Me.lblInstruct.Size = New System.Drawing.Size(526, 67)
        Me.lblInstruct.TabIndex = 45
        Me.lblInstruct.Text = "Perform deletes from payroll?"
        '
        'frmImportDelete_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(526, 413)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblInstruct)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSelNone)
        Me.Controls.Add(Me.lvwStaff)
        Me.Controls.Add(Me.btnSelAll)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportDelete_API"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Deleted Employees"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnSelNone As System.Windows.Forms.Button
    Friend WithEvents lvwStaff As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnSelAll As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblInstruct As System.Windows.Forms.Label
End Class
End Namespace
