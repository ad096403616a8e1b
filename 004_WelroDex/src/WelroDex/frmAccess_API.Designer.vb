Namespace WelroDex
Partial Class frmAccess_API
    Inherits System.Windows.Forms.Form

    Protected WithEvents grdSites As uctGrid
    Protected WithEvents btnClose As System.Windows.Forms.Button
    Protected WithEvents btnSave As System.Windows.Forms.Button
    Protected WithEvents Label2 As System.Windows.Forms.Label
    Protected WithEvents cboUsers As System.Windows.Forms.ComboBox
    Protected WithEvents btnChangeEmail As System.Windows.Forms.Button
    Protected WithEvents btnDeleteUser As System.Windows.Forms.Button
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnSelectDeselectAll As System.Windows.Forms.Button
    Protected WithEvents cboSites As System.Windows.Forms.ComboBox
    Protected WithEvents lblSites As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccess_API))
        Me.grdSites = New uctGrid()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboUsers = New System.Windows.Forms.ComboBox()
        Me.btnChangeEmail = New System.Windows.Forms.Button()
        Me.btnDeleteUser = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSelectDeselectAll = New System.Windows.Forms.Button()
        Me.cboSites = New System.Windows.Forms.ComboBox()
        Me.lblSites = New System.Windows.Forms.Label()
        Me.chkMFA = New System.Windows.Forms.CheckBox()
        Me.btnMFA = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'grdSites
        '
        Me.grdSites.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdSites.AutoResizeColumns = False
        Me.grdSites.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grdSites.Location = New System.Drawing.Point(15, 96)
        Me.grdSites.Margin = New System.Windows.Forms.Padding(4)
        Me.grdSites.Name = "grdSites"
        Me.grdSites.Size = New System.Drawing.Size(756, 396)
        Me.grdSites.TabIndex = 65
        Me.grdSites.usrAdvanced = resources.GetString("grdSites.usrAdvanced")
        Me.grdSites.usrAllowColumnSort = False
        Me.grdSites.usrAllowMultiSelect = False
        Me.grdSites.usrAllowRowDrag = False
        Me.grdSites.usrColHeaderHeight = 50
        Me.grdSites.usrColWidthIsPercentage = False
        Me.grdSites.usrFrozenColumnCount = 1
        Me.grdSites.usrIncludeCommasInNumericValues = False
        Me.grdSites.usrRowHeaderWidth = 0
        Me.grdSites.usrRowHeight = 22
        Me.grdSites.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.grdSites.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(697, 499)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 73
        Me.btnClose.Text = ""
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(535, 499)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 72
        Me.btnSave.Text = ""
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 75
        Me.Label2.Text = ""
        '
        'cboUsers
        '
        Me.cboUsers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboUsers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUsers.FormattingEnabled = True
        Me.cboUsers.Location = New System.Drawing.Point(53, 39)
        Me.cboUsers.Name = "cboUsers"
        Me.cboUsers.Size = New System.Drawing.Size(382, 21)
        Me.cboUsers.TabIndex = 76
        '
        'btnChangeEmail
        '
        Me.btnChangeEmail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnChangeEmail.Enabled = False
        Me.btnChangeEmail.Location = New System.Drawing.Point(441, 37)
        Me.btnChangeEmail.Name = "btnChangeEmail"
        Me.btnChangeEmail.Size = New System.Drawing.Size(148, 23)
        Me.btnChangeEmail.TabIndex = 77
        Me.btnChangeEmail.Text = ""
        Me.btnChangeEmail.UseVisualStyleBackColor = True
        '
        'btnDeleteUser
        '
        Me.btnDeleteUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteUser.Enabled = False
        Me.btnDeleteUser.Location = New System.Drawing.Point(595, 37)
        Me.btnDeleteUser.Name = "btnDeleteUser"
        Me.btnDeleteUser.Size = New System.Drawing.Size(148, 23)
        Me.btnDeleteUser.TabIndex = 78
        Me.btnDeleteUser.Text = ""
        Me.btnDeleteUser.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(616, 499)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 79
        Me.btnCancel.Text = ""
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSelectDeselectAll
        '
        Me.btnSelectDeselectAll.Location = New System.Drawing.Point(53, 66)
        Me.btnSelectDeselectAll.Name = "btnSelectDeselectAll"
        Me.btnSelectDeselectAll.Size = New System.Drawing.Size(148, 23)
        Me.btnSelectDeselectAll.TabIndex = 80
        Me.btnSelectDeselectAll.Text = ""
        Me.btnSelectDeselectAll.UseVisualStyleBackColor = True
        '
        'cboSites
        '
        Me.cboSites.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSites.FormattingEnabled = True
        Me.cboSites.Location = New System.Drawing.Point(53, 12)
        Me.cboSites.Name = "cboSites"
        Me.cboSites.Size = New System.Drawing.Size(174, 21)
        Me.cboSites.TabIndex = 82
        '
        'lblSites
        '
        Me.lblSites.AutoSize = True
        Me.lblSites.Location = New System.Drawing.Point(12, 15)
        Me.lblSites.Name = "lblSites"
        Me.lblSites.Size = New System.Drawing.Size(33, 13)
        Me.lblSites.TabIndex = 81
        Me.lblSites.Text = ""
        '
        'chkMFA
        '
        Me.chkMFA.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMFA.AutoSize = True
        Me.chkMFA.Enabled = False
        Me.chkMFA.Location = New System.Drawing.Point(595, 72)
        Me.chkMFA.Name = "chkMFA"
        Me.chkMFA.Size = New System.Drawing.Size(118, 17)
        Me.chkMFA.TabIndex = 83
        Me.chkMFA.Text = ""
        Me.chkMFA.UseVisualStyleBackColor = True
        '
        'btnMFA
        '
        Me.btnMFA.Location = New System.Drawing.Point(441, 68)
        Me.btnMFA.Name = "btnMFA"
        Me.btnMFA.Size = New System.Drawing.Size(148, 23)
        Me.btnMFA.TabIndex = 84
        Me.btnMFA.Text = ""
        Me.btnMFA.UseVisualStyleBackColor = True
        Me.btnMFA.Visible = False
        '
        'frmAccess_API
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 534)
        Me.Controls.Add(Me.btnMFA)
        Me.Controls.Add(Me.chkMFA)
        Me.Controls.Add(Me.cboSites)
        Me.Controls.Add(Me.lblSites)
        Me.Controls.Add(Me.btnSelectDeselectAll)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnDeleteUser)
        Me.Controls.Add(Me.btnChangeEmail)
        Me.Controls.Add(Me.grdSites)
        Me.Controls.Add(Me.cboUsers)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.MinimizeBox = False
        Me.Name = "frmAccess_API"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ""
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
End Namespace
