Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStaffNonPayroll_API
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.lvwStaff = New System.Windows.Forms.ListView
        Me.colSurname = New System.Windows.Forms.ColumnHeader
        Me.colFirstName = New System.Windows.Forms.ColumnHeader
        Me.colDepartment = New System.Windows.Forms.ColumnHeader
        Me.colPayGroup = New System.Windows.Forms.ColumnHeader
        Me.colBaseRate = New System.Windows.Forms.ColumnHeader
        Me.colAltRate = New System.Windows.Forms.ColumnHeader
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnCreate = New System.Windows.Forms.Button
        Me.btnSetSelected = New System.Windows.Forms.Button
        Me.lblTotalStaff = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkShowTerm = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lvwStaff
        '
        Me.lvwStaff.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSurname, Me.colFirstName, Me.colDepartment, Me.colPayGroup, Me.colBaseRate, Me.colAltRate})
        Me.lvwStaff.FullRowSelect = True
        Me.lvwStaff.HideSelection = False
        Me.lvwStaff.Location = New System.Drawing.Point(12, 12)
        Me.lvwStaff.Name = "lvwStaff"
        Me.lvwStaff.Size = New System.Drawing.Size(591, 345)
        Me.lvwStaff.TabIndex = 1
        Me.lvwStaff.UseCompatibleStateImageBehavior = False
        Me.lvwStaff.View = System.Windows.Forms.View.Details
        '
        'colSurname
        '
        Me.colSurname.Text = "Surname"
        Me.colSurname.Width = 100
        '
        'colFirstName
        '
        Me.colFirstName.Text = "First Name"
        Me.colFirstName.Width = 100
        '
        'colDepartment
        '
        Me.colDepartment.Text = "Department"
        Me.colDepartment.Width = 147
        '
        'colPayGroup
        '
        Me.colPayGroup.Text = "Pay Group"
        Me.colPayGroup.Width = 93
        '
        'colBaseRate
        '
        Me.colBaseRate.Text = "Base Rate"
        Me.colBaseRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colBaseRate.Width = 63
        '
        'colAltRate
        '
        Me.colAltRate.Text = "alt Base Rate"
        Me.colAltRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colAltRate.Width = 63
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(502, 367)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(101, 23)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Enabled = False
        Me.btnEdit.Location = New System.Drawing.Point(77, 367)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(59, 23)
        Me.btnEdit.TabIndex = 11
        Me.btnEdit.Text = "Edit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(12, 367)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(59, 23)
        Me.btnCreate.TabIndex = 10
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'btnSetSelected
        '
        Me.btnSetSelected.Location = New System.Drawing.Point(275, 366)
        Me.btnSetSelected.Name = "btnSetSelected"
        Me.btnSetSelected.Size = New System.Drawing.Size(75, 23)
        Me.btnSetSelected.TabIndex = 13
        Me.btnSetSelected.Text = "Set Selected"
        Me.btnSetSelected.UseVisualStyleBackColor = True
        '
        'lblTotalStaff
        '
        Me.lblTotalStaff.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalStaff.AutoSize = True
        Me.lblTotalStaff.Location = New System.Drawing.Point(457, 372)
        Me.lblTotalStaff.Name = "lblTotalStaff"
        Me.lblTotalStaff.Size = New System.Drawing.Size(0, 13)
        Me.lblTotalStaff.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(394, 372)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = StringTable.StringTable.GetMessageText(432846)
        '
        'chkShowTerm
        '
        Me.chkShowTerm.AutoSize = True
        Me.chkShowTerm.Location = New System.Drawing.Point(143, 372)
        Me.chkShowTerm.Name = "chkShowTerm"
        Me.chkShowTerm.Size = New System.Drawing.Size(109, 17)
        Me.chkShowTerm.TabIndex = 19
        Me.chkShowTerm.Text = "Include Terminated"
        Me.chkShowTerm.UseVisualStyleBackColor = True
        '
        'frmStaffNonPayroll_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 406)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkShowTerm)
        Me.Controls.Add(Me.lblTotalStaff)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnSetSelected)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.lvwStaff)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStaffNonPayroll_API"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Stuff"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents lvwStaff As System.Windows.Forms.ListView
    Protected WithEvents colSurname As System.Windows.Forms.ColumnHeader
    Protected WithEvents colFirstName As System.Windows.Forms.ColumnHeader
    Protected WithEvents colDepartment As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnClose As System.Windows.Forms.Button
    Protected WithEvents btnEdit As System.Windows.Forms.Button
    Protected WithEvents btnCreate As System.Windows.Forms.Button
    Protected WithEvents colPayGroup As System.Windows.Forms.ColumnHeader
    Protected WithEvents colBaseRate As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnSetSelected As System.Windows.Forms.Button
    Protected WithEvents colAltRate As System.Windows.Forms.ColumnHeader
    Public WithEvents lblTotalStaff As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkShowTerm As System.Windows.Forms.CheckBox
End Class
End Namespace
