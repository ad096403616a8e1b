Namespace DepartmentSetup2
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DepartmentSetupForm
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkControl = New WelroDex.uctGroupCheck()
        Me.btnMoveDeptDown = New System.Windows.Forms.Button()
        Me.btnMoveDeptUp = New System.Windows.Forms.Button()
        Me.btnDepartmentEdit = New System.Windows.Forms.Button()
        Me.lvwDepartments = New System.Windows.Forms.ListView()
        Me.colDepartment = New System.Windows.Forms.ColumnHeader()
        Me.colMYOBJob = New System.Windows.Forms.ColumnHeader()
        Me.colParallelMYOBJob = New System.Windows.Forms.ColumnHeader()
        Me.colRatios = New System.Windows.Forms.ColumnHeader()
        Me.colMaxHours = New System.Windows.Forms.ColumnHeader()
        Me.btnDepartmentDelete = New System.Windows.Forms.Button()
        Me.btnDepartmentCreate = New System.Windows.Forms.Button()
        Me.chkControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(460, 266)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = StringTable.StringTable.GetMessageText(16086)
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(541, 266)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = StringTable.StringTable.GetMessageText(35228)
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkControl
        '
        Me.chkControl.Controls.Add(Me.btnMoveDeptDown)
        Me.chkControl.Controls.Add(Me.btnMoveDeptUp)
        Me.chkControl.Controls.Add(Me.btnDepartmentEdit)
        Me.chkControl.Controls.Add(Me.lvwDepartments)
        Me.chkControl.Controls.Add(Me.btnDepartmentDelete)
        Me.chkControl.Controls.Add(Me.btnDepartmentCreate)
        Me.chkControl.HideContainer = False
        Me.chkControl.Location = New System.Drawing.Point(12, 12)
        Me.chkControl.Name = "chkControl"
        Me.chkControl.Size = New System.Drawing.Size(607, 249)
        Me.chkControl.TabIndex = 94
        Me.chkControl.Text = StringTable.StringTable.GetMessageText(439940)
        '
        'btnMoveDeptDown
        '
        Me.btnMoveDeptDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDeptDown.Location = New System.Drawing.Point(579, 109)
        Me.btnMoveDeptDown.Name = "btnMoveDeptDown"
        Me.btnMoveDeptDown.Size = New System.Drawing.Size(25, 27)
        Me.btnMoveDeptDown.TabIndex = 97
        Me.btnMoveDeptDown.Text = StringTable.StringTable.GetMessageText(327794)
        Me.btnMoveDeptDown.UseVisualStyleBackColor = True
        '
        'btnMoveDeptUp
        '
        Me.btnMoveDeptUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMoveDeptUp.Font = New System.Drawing.Font(StringTable.StringTable.GetMessageText(213860), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMoveDeptUp.Location = New System.Drawing.Point(579, 78)
        Me.btnMoveDeptUp.Name = "btnMoveDeptUp"
        Me.btnMoveDeptUp.Size = New System.Drawing.Size(25, 25)
        Me.btnMoveDeptUp.TabIndex = 96
        Me.btnMoveDeptUp.Text = StringTable.StringTable.GetMessageText(327830)
        Me.btnMoveDeptUp.UseVisualStyleBackColor = True
        '
        'btnDepartmentEdit
        '
        Me.btnDepartmentEdit.Enabled = False
        Me.btnDepartmentEdit.Location = New System.Drawing.Point(179, 210)
        Me.btnDepartmentEdit.Name = "btnDepartmentEdit"
        Me.btnDepartmentEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnDepartmentEdit.TabIndex = 41
        Me.btnDepartmentEdit.Text = StringTable.StringTable.GetMessageText(235038)
        Me.btnDepartmentEdit.UseVisualStyleBackColor = True
        '
        'lvwDepartments
        '
        Me.lvwDepartments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDepartment, Me.colMYOBJob, Me.colParallelMYOBJob, Me.colRatios, Me.colMaxHours})
        Me.lvwDepartments.FullRowSelect = True
        Me.lvwDepartments.HideSelection = False
        Me.lvwDepartments.Location = New System.Drawing.Point(17, 23)
        Me.lvwDepartments.MultiSelect = False
        Me.lvwDepartments.Name = "lvwDepartments"
        Me.lvwDepartments.Size = New System.Drawing.Size(556, 181)
        Me.lvwDepartments.TabIndex = 39
        Me.lvwDepartments.UseCompatibleStateImageBehavior = False
        Me.lvwDepartments.View = System.Windows.Forms.View.Details
        '
        'colDepartment
        '
        Me.colDepartment.Text = StringTable.StringTable.GetMessageText(44968)
        Me.colDepartment.Width = 126
        '
        'colMYOBJob
        '
        Me.colMYOBJob.Text = StringTable.StringTable.GetMessageText(257944)
        Me.colMYOBJob.Width = 131
        '
        'colParallelMYOBJob
        '
        Me.colParallelMYOBJob.Text = StringTable.StringTable.GetMessageText(440002)
        Me.colParallelMYOBJob.Width = 131
        '
        'colRatios
        '
        Me.colRatios.Text = "Ratio"
        '
        'colMaxHours
        '
        Me.colMaxHours.Text = StringTable.StringTable.GetMessageText(326816)
        Me.colMaxHours.Width = 100
        '
        'btnDepartmentDelete
        '
        Me.btnDepartmentDelete.Enabled = False
        Me.btnDepartmentDelete.Location = New System.Drawing.Point(98, 210)
        Me.btnDepartmentDelete.Name = "btnDepartmentDelete"
        Me.btnDepartmentDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDepartmentDelete.TabIndex = 37
        Me.btnDepartmentDelete.Text = StringTable.StringTable.GetMessageText(88870)
        Me.btnDepartmentDelete.UseVisualStyleBackColor = True
        '
        'btnDepartmentCreate
        '
        Me.btnDepartmentCreate.Location = New System.Drawing.Point(17, 210)
        Me.btnDepartmentCreate.Name = "btnDepartmentCreate"
        Me.btnDepartmentCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnDepartmentCreate.TabIndex = 36
        Me.btnDepartmentCreate.Text = StringTable.StringTable.GetMessageText(309928)
        Me.btnDepartmentCreate.UseVisualStyleBackColor = True
        '
        'DepartmentSetupForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(631, 301)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkControl)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DepartmentSetupForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable.StringTable.GetMessageText(440078)
        Me.chkControl.ResumeLayout(False)
        Me.chkControl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents chkControl As WelroDex.uctGroupCheck
    Protected WithEvents lvwDepartments As System.Windows.Forms.ListView
    Protected WithEvents colDepartment As System.Windows.Forms.ColumnHeader
    Protected WithEvents colMYOBJob As System.Windows.Forms.ColumnHeader
    Protected WithEvents btnDepartmentDelete As System.Windows.Forms.Button
    Protected WithEvents btnDepartmentCreate As System.Windows.Forms.Button
    Protected WithEvents btnDepartmentEdit As System.Windows.Forms.Button
    Protected WithEvents btnMoveDeptDown As System.Windows.Forms.Button
    Protected WithEvents btnMoveDeptUp As System.Windows.Forms.Button
    Protected WithEvents colRatios As System.Windows.Forms.ColumnHeader
    Friend WithEvents colParallelMYOBJob As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMaxHours As System.Windows.Forms.ColumnHeader
End Class
End Namespace
