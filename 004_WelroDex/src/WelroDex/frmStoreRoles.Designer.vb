Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStoreRoles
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStoreRoles))
        Me.grdRoles = New WelroDex.uctGrid()
        Me.btnRoleCreate = New System.Windows.Forms.Button()
        Me.btnRoleDelete = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.clrPick = New System.Windows.Forms.ColorDialog()
        Me.chkControl = New WelroDex.uctGroupCheck()
        Me.chkShowInactive = New System.Windows.Forms.CheckBox()
        Me.chkControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdRoles
        '
        Me.grdRoles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdRoles.AutoResizeColumns = False
        Me.grdRoles.Location = New System.Drawing.Point(10, 48)
        Me.grdRoles.Name = "grdRoles"
        Me.grdRoles.Size = New System.Drawing.Size(376, 309)
        Me.grdRoles.TabIndex = 66
        Me.grdRoles.usrAdvanced = ""
        Me.grdRoles.usrAllowColumnSort = True
        Me.grdRoles.usrAllowMultiSelect = False
        Me.grdRoles.usrAllowRowDrag = True
        Me.grdRoles.usrColHeaderHeight = 40
        Me.grdRoles.usrColWidthIsPercentage = False
        Me.grdRoles.usrFrozenColumnCount = 1
        Me.grdRoles.usrIncludeCommasInNumericValues = False
        Me.grdRoles.usrRowHeaderWidth = 0
        Me.grdRoles.usrRowHeight = 22
        Me.grdRoles.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.grdRoles.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'btnRoleCreate
        '
        Me.btnRoleCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRoleCreate.Location = New System.Drawing.Point(391, 48)
        Me.btnRoleCreate.Name = "btnRoleCreate"
        Me.btnRoleCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnRoleCreate.TabIndex = 36
        Me.btnRoleCreate.Text = "Add Role"
        Me.btnRoleCreate.UseVisualStyleBackColor = True
        '
        'btnRoleDelete
        '
        Me.btnRoleDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRoleDelete.Location = New System.Drawing.Point(391, 77)
        Me.btnRoleDelete.Name = "btnRoleDelete"
        Me.btnRoleDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnRoleDelete.TabIndex = 37
        Me.btnRoleDelete.Text = "Delete Role"
        Me.btnRoleDelete.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(404, 389)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 99
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(323, 389)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 98
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'chkControl
        '
        Me.chkControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkControl.Controls.Add(Me.chkShowInactive)
        Me.chkControl.Controls.Add(Me.btnRoleCreate)
        Me.chkControl.Controls.Add(Me.btnRoleDelete)
        Me.chkControl.Controls.Add(Me.grdRoles)
        Me.chkControl.HideContainer = False
        Me.chkControl.Location = New System.Drawing.Point(12, 12)
        Me.chkControl.Name = "chkControl"
        Me.chkControl.Size = New System.Drawing.Size(469, 371)
        Me.chkControl.TabIndex = 67
        Me.chkControl.Text = ""
        '
        'chkShowInactive
        '
        Me.chkShowInactive.AutoSize = True
        Me.chkShowInactive.Location = New System.Drawing.Point(10, 23)
        Me.chkShowInactive.Name = "chkShowInactive"
        Me.chkShowInactive.Size = New System.Drawing.Size(124, 17)
        Me.chkShowInactive.TabIndex = 68
        Me.chkShowInactive.Text = "Show Inactive"
        Me.chkShowInactive.UseVisualStyleBackColor = True
        '
        'frmStoreRoles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(494, 418)
        Me.Controls.Add(Me.chkControl)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "frmStoreRoles"
        Me.Text = "Access Roles"
        Me.chkControl.ResumeLayout(False)
        Me.chkControl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents grdRoles As uctGrid
    Protected WithEvents btnRoleCreate As System.Windows.Forms.Button
    Protected WithEvents btnRoleDelete As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents clrPick As System.Windows.Forms.ColorDialog
    Protected WithEvents chkControl As WelroDex.uctGroupCheck
    Friend WithEvents chkShowInactive As System.Windows.Forms.CheckBox
End Class
End Namespace
