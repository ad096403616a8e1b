Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRoles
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRoles))
        Me.gbroles = New System.Windows.Forms.GroupBox
        Me.chkShowInactive = New System.Windows.Forms.CheckBox
        Me.grdRoles = New WelroDex.uctGrid
        Me.btnRoleCreate = New System.Windows.Forms.Button
        Me.btnRoleDelete = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.clrPick = New System.Windows.Forms.ColorDialog
        Me.btnoptAllow = New System.Windows.Forms.Button
        Me.gbroles.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbroles
        '
        Me.gbroles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbroles.Controls.Add(Me.chkShowInactive)
        Me.gbroles.Controls.Add(Me.grdRoles)
        Me.gbroles.Controls.Add(Me.btnRoleCreate)
        Me.gbroles.Controls.Add(Me.btnRoleDelete)
        Me.gbroles.Location = New System.Drawing.Point(12, 12)
        Me.gbroles.Name = "gbroles"
        Me.gbroles.Size = New System.Drawing.Size(683, 350)
        Me.gbroles.TabIndex = 94
        Me.gbroles.TabStop = False
        Me.gbroles.Text = "Roles"
        '
        'chkShowInactive
        '
        Me.chkShowInactive.AutoSize = True
        Me.chkShowInactive.Location = New System.Drawing.Point(6, 19)
        Me.chkShowInactive.Name = "chkShowInactive"
        Me.chkShowInactive.Size = New System.Drawing.Size(124, 17)
        Me.chkShowInactive.TabIndex = 67
        Me.chkShowInactive.Text = "Show &Inactive Roles"
        Me.chkShowInactive.UseVisualStyleBackColor = True
        '
        'grdRoles
        '
        Me.grdRoles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdRoles.AutoResizeColumns = False
        Me.grdRoles.Location = New System.Drawing.Point(6, 42)
        Me.grdRoles.Name = "grdRoles"
        Me.grdRoles.Size = New System.Drawing.Size(587, 297)
        Me.grdRoles.TabIndex = 66
        Me.grdRoles.usrAdvanced = resources.GetString("grdRoles.usrAdvanced")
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
        Me.btnRoleCreate.Location = New System.Drawing.Point(599, 19)
        Me.btnRoleCreate.Name = "btnRoleCreate"
        Me.btnRoleCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnRoleCreate.TabIndex = 36
        Me.btnRoleCreate.Text = "Create"
        Me.btnRoleCreate.UseVisualStyleBackColor = True
        '
        'btnRoleDelete
        '
        Me.btnRoleDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRoleDelete.Location = New System.Drawing.Point(599, 48)
        Me.btnRoleDelete.Name = "btnRoleDelete"
        Me.btnRoleDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnRoleDelete.TabIndex = 37
        Me.btnRoleDelete.Text = "Delete"
        Me.btnRoleDelete.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(538, 368)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 95
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(619, 368)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 96
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnoptAllow
        '
        Me.btnoptAllow.Location = New System.Drawing.Point(18, 359)
        Me.btnoptAllow.Name = "btnoptAllow"
        Me.btnoptAllow.Size = New System.Drawing.Size(159, 23)
        Me.btnoptAllow.TabIndex = 97
        Me.btnoptAllow.Text = "Optional Allowance Settings"
        Me.btnoptAllow.UseVisualStyleBackColor = True
        '
        'frmRoles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 403)
        Me.Controls.Add(Me.btnoptAllow)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbroles)
        Me.Name = "frmRoles"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Roles"
        Me.gbroles.ResumeLayout(False)
        Me.gbroles.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents gbroles As System.Windows.Forms.GroupBox
    Public WithEvents btnRoleCreate As System.Windows.Forms.Button
    Public WithEvents btnRoleDelete As System.Windows.Forms.Button
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents grdRoles As WelroDex.uctGrid
    Public WithEvents clrPick As System.Windows.Forms.ColorDialog
    Friend WithEvents chkShowInactive As System.Windows.Forms.CheckBox
    Friend WithEvents btnoptAllow As System.Windows.Forms.Button
End Class
End Namespace
