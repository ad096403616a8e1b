Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDeptSelection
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

        Me.lvDepts = New System.Windows.Forms.ListView()
        Me.Department = New System.Windows.Forms.ColumnHeader()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkSelall = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lvDepts
        '
        Me.lvDepts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvDepts.CheckBoxes = True
        Me.lvDepts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Department})
        Me.lvDepts.HideSelection = False
        Me.lvDepts.Location = New System.Drawing.Point(13, 43)
        Me.lvDepts.Name = "lvDepts"
        Me.lvDepts.Size = New System.Drawing.Size(319, 286)
        Me.lvDepts.TabIndex = 0
        Me.lvDepts.UseCompatibleStateImageBehavior = False
        Me.lvDepts.View = System.Windows.Forms.View.List
        '
        'Department
        '
        Me.Department.Text = "Department"
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(257, 347)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(176, 347)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(246, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Please select the departments you want to see."
        '
        'chkSelall
        '
        Me.chkSelall.AutoSize = True
        Me.chkSelall.Location = New System.Drawing.Point(13, 342)
        Me.chkSelall.Name = "chkSelall"
        Me.chkSelall.Size = New System.Drawing.Size(120, 17)
        Me.chkSelall.TabIndex = 4
        Me.chkSelall.Text = "Select/unselect all"
        Me.chkSelall.UseVisualStyleBackColor = True
        '
        'frmDeptSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 382)
        Me.Controls.Add(Me.chkSelall)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lvDepts)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmDeptSelection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Department Selection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents lvDepts As System.Windows.Forms.ListView
    Protected WithEvents btnOk As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents Department As System.Windows.Forms.ColumnHeader
    Protected WithEvents chkSelall As System.Windows.Forms.CheckBox
End Class
End Namespace
