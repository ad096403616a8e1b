Imports MemCompressor
Imports SolriNia

Namespace WelroDex
Partial Public Class frmDepartments_API
    Inherits System.Windows.Forms.Form

#Region "Automated Form Code - DO NOT EDIT ANYTHING IN THIS REGION!!!"
    'Required by the Windows Form Designer
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.fgMain = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.chkRosterByDept = New uctGroupCheck
        Me.btnMoveDeptDown = New System.Windows.Forms.Button
        Me.btnMoveDeptUp = New System.Windows.Forms.Button
        Me.lvwDepartments = New System.Windows.Forms.ListView
        Me.colDepartment = New System.Windows.Forms.ColumnHeader
        Me.colMYOBJob = New System.Windows.Forms.ColumnHeader
        Me.btnDepartmentDelete = New System.Windows.Forms.Button
        Me.btnDepartmentCreate = New System.Windows.Forms.Button
        Me.btnDepartmentEdit = New System.Windows.Forms.Button
        Me.btnRemoveImage = New System.Windows.Forms.Button
        Me.btnAddImage = New System.Windows.Forms.Button
        Me.pbDept = New System.Windows.Forms.PictureBox
        Me.pnlImage = New System.Windows.Forms.Panel
        CType(Me.fgMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.chkRosterByDept.SuspendLayout()
        CType(Me.pbDept, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImage.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(642, 520)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 23)
        Me.btnCancel.TabIndex = 55
        Me.btnCancel.Text = "C&ancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(550, 520)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(86, 23)
        Me.btnOK.TabIndex = 54
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'fgMain
        '
        Me.fgMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fgMain.ColumnInfo = ""
        Me.fgMain.Location = New System.Drawing.Point(12, 225)
        Me.fgMain.Name = "fgMain"
        Me.fgMain.Rows.Count = 0
        Me.fgMain.Rows.DefaultSize = 19
        Me.fgMain.Rows.Fixed = 0
        Me.fgMain.Size = New System.Drawing.Size(717, 289)
        Me.fgMain.TabIndex = 97
        '
        'chkRosterByDept
        '
        Me.chkRosterByDept.Controls.Add(Me.btnMoveDeptDown)
        Me.chkRosterByDept.Controls.Add(Me.btnMoveDeptUp)
        Me.chkRosterByDept.Controls.Add(Me.lvwDepartments)
        Me.chkRosterByDept.Controls.Add(Me.btnDepartmentDelete)
        Me.chkRosterByDept.Controls.Add(Me.btnDepartmentCreate)
        Me.chkRosterByDept.Controls.Add(Me.btnDepartmentEdit)
        Me.chkRosterByDept.HideContainer = False
        Me.chkRosterByDept.Location = New System.Drawing.Point(12, 12)
        Me.chkRosterByDept.Name = "chkRosterByDept"
        Me.chkRosterByDept.Size = New System.Drawing.Size(378, 204)
        Me.chkRosterByDept.TabIndex = 94
        Me.chkRosterByDept.Text = "Roster By Department?"
        '
        'btnMoveDeptDown
        '
        Me.btnMoveDeptDown.Location = New System.Drawing.Point(342, 99)
        Me.btnMoveDeptDown.Name = "btnMoveDeptDown"
        Me.btnMoveDeptDown.Size = New System.Drawing.Size(25, 27)
        Me.btnMoveDeptDown.TabIndex = 95
        Me.btnMoveDeptDown.Text = "R"
        Me.btnMoveDeptDown.UseVisualStyleBackColor = True
        '
        'btnMoveDeptUp
        '
        Me.btnMoveDeptUp.Font = New System.Drawing.Font("Wingdings 3", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMoveDeptUp.Location = New System.Drawing.Point(342, 68)
        Me.btnMoveDeptUp.Name = "btnMoveDeptUp"
        Me.btnMoveDeptUp.Size = New System.Drawing.Size(25, 25)
        Me.btnMoveDeptUp.TabIndex = 94
        Me.btnMoveDeptUp.Text = "Q"
        Me.btnMoveDeptUp.UseVisualStyleBackColor = True
        '
        'lvwDepartments
        '
        Me.lvwDepartments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDepartment, Me.colMYOBJob})
        Me.lvwDepartments.FullRowSelect = True
        Me.lvwDepartments.HideSelection = False
        Me.lvwDepartments.Location = New System.Drawing.Point(17, 23)
        Me.lvwDepartments.MultiSelect = False
        Me.lvwDepartments.Name = "lvwDepartments"
        Me.lvwDepartments.Size = New System.Drawing.Size(319, 142)
        Me.lvwDepartments.TabIndex = 39
        Me.lvwDepartments.UseCompatibleStateImageBehavior = False
        Me.lvwDepartments.View = System.Windows.Forms.View.Details
        '
        'colDepartment
        '
        Me.colDepartment.Text = "Department Name"
        Me.colDepartment.Width = 180
        '
        'colMYOBJob
        '
        Me.colMYOBJob.Text = "Department Code"
        Me.colMYOBJob.Width = 131
        '
        'btnDepartmentDelete
        '
        Me.btnDepartmentDelete.Enabled = False
        Me.btnDepartmentDelete.Location = New System.Drawing.Point(98, 171)
        Me.btnDepartmentDelete.Name = "btnDepartmentDelete"
        Me.btnDepartmentDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDepartmentDelete.TabIndex = 37
        Me.btnDepartmentDelete.Text = "&Remove"
        Me.btnDepartmentDelete.UseVisualStyleBackColor = True
        '
        'btnDepartmentCreate
        '
        Me.btnDepartmentCreate.Location = New System.Drawing.Point(17, 171)
        Me.btnDepartmentCreate.Name = "btnDepartmentCreate"
        Me.btnDepartmentCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnDepartmentCreate.TabIndex = 36
        Me.btnDepartmentCreate.Text = "Create &New"
        Me.btnDepartmentCreate.UseVisualStyleBackColor = True
        '
        'btnDepartmentEdit
        '
        Me.btnDepartmentEdit.Enabled = False
        Me.btnDepartmentEdit.Location = New System.Drawing.Point(179, 171)
        Me.btnDepartmentEdit.Name = "btnDepartmentEdit"
        Me.btnDepartmentEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnDepartmentEdit.TabIndex = 40
        Me.btnDepartmentEdit.Text = "Edit"
        Me.btnDepartmentEdit.UseVisualStyleBackColor = True
        '
        'btnRemoveImage
        '
        Me.btnRemoveImage.Location = New System.Drawing.Point(196, 52)
        Me.btnRemoveImage.Name = "btnRemoveImage"
        Me.btnRemoveImage.Size = New System.Drawing.Size(123, 31)
        Me.btnRemoveImage.TabIndex = 101
        Me.btnRemoveImage.Text = "Q"
        Me.btnRemoveImage.UseVisualStyleBackColor = True
        '
        'btnAddImage
        '
        Me.btnAddImage.Location = New System.Drawing.Point(196, 0)
        Me.btnAddImage.Name = "btnAddImage"
        Me.btnAddImage.Size = New System.Drawing.Size(123, 31)
        Me.btnAddImage.TabIndex = 99
        Me.btnAddImage.Text = "Add Image"
        Me.btnAddImage.UseVisualStyleBackColor = True
        '
        'pbDept
        '
        Me.pbDept.Location = New System.Drawing.Point(4, 0)
        Me.pbDept.Name = "pbDept"
        Me.pbDept.Size = New System.Drawing.Size(186, 146)
        Me.pbDept.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbDept.TabIndex = 100
        Me.pbDept.TabStop = False
        '
        'pnlImage
        '
        Me.pnlImage.Controls.Add(Me.btnAddImage)
        Me.pnlImage.Controls.Add(Me.btnRemoveImage)
        Me.pnlImage.Controls.Add(Me.pbDept)
        Me.pnlImage.Location = New System.Drawing.Point(396, 22)
        Me.pnlImage.Name = "pnlImage"
        Me.pnlImage.Size = New System.Drawing.Size(322, 184)
        Me.pnlImage.TabIndex = 102
        '
        'frmDepartments_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(740, 555)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlImage)
        Me.Controls.Add(Me.fgMain)
        Me.Controls.Add(Me.chkRosterByDept)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDepartments_API"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create/Edit Departments"
        CType(Me.fgMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.chkRosterByDept.ResumeLayout(False)
        Me.chkRosterByDept.PerformLayout()
        CType(Me.pbDept, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
