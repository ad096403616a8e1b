Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMobileClockSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMobileClockSettings))
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.updProximityMeters = New System.Windows.Forms.NumericUpDown()
        Me.lblDistanceMeters = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.uctgrpProximityByRole = New WelroDex.uctGroupOption()
        Me.uctRole = New WelroDex.uctGrid()
        Me.uctgrpProximityByDepartment = New WelroDex.uctGroupOption()
        Me.uctDept = New WelroDex.uctGrid()
        Me.uctgrpProximityToSite = New WelroDex.uctGroupOption()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnLookupAddress = New System.Windows.Forms.Button()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.txtAddress = New System.Windows.Forms.TextBox()
        Me.pnlMain.SuspendLayout()
        CType(Me.updProximityMeters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uctgrpProximityByRole.SuspendLayout()
        Me.uctgrpProximityByDepartment.SuspendLayout()
        Me.uctgrpProximityToSite.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.updProximityMeters)
        Me.pnlMain.Controls.Add(Me.lblDistanceMeters)
        Me.pnlMain.Controls.Add(Me.uctgrpProximityByRole)
        Me.pnlMain.Controls.Add(Me.uctgrpProximityByDepartment)
        Me.pnlMain.Controls.Add(Me.uctgrpProximityToSite)
        Me.pnlMain.Location = New System.Drawing.Point(12, 12)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(746, 586)
        Me.pnlMain.TabIndex = 1
        '
        'updProximityMeters
        '
        Me.updProximityMeters.Location = New System.Drawing.Point(185, 17)
        Me.updProximityMeters.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.updProximityMeters.Name = "updProximityMeters"
        Me.updProximityMeters.Size = New System.Drawing.Size(76, 20)
        Me.updProximityMeters.TabIndex = 6
        Me.updProximityMeters.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'lblDistanceMeters
        '
        Me.lblDistanceMeters.AutoSize = True
        Me.lblDistanceMeters.Location = New System.Drawing.Point(27, 19)
        Me.lblDistanceMeters.Name = "lblDistanceMeters"
        Me.lblDistanceMeters.Size = New System.Drawing.Size(286, 13)
        Me.lblDistanceMeters.TabIndex = 7
        Me.lblDistanceMeters.Text = "   Allow Mobile Clocking when user is within this distance in meters:"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(649, 606)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(105, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(538, 606)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(105, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'uctgrpProximityByRole
        '
        Me.uctgrpProximityByRole.Checked = False
        Me.uctgrpProximityByRole.Controls.Add(Me.uctRole)
        Me.uctgrpProximityByRole.HideContainer = False
        Me.uctgrpProximityByRole.Location = New System.Drawing.Point(3, 370)
        Me.uctgrpProximityByRole.Name = "uctgrpProximityByRole"
        Me.uctgrpProximityByRole.Size = New System.Drawing.Size(740, 210)
        Me.uctgrpProximityByRole.TabIndex = 5
        Me.uctgrpProximityByRole.Text = "By Employee's Authorised Site"
        '
        'uctRole
        '
        Me.uctRole.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uctRole.AutoResizeColumns = False
        Me.uctRole.Location = New System.Drawing.Point(27, 23)
        Me.uctRole.Name = "uctRole"
        Me.uctRole.Size = New System.Drawing.Size(698, 172)
        Me.uctRole.TabIndex = 68
        Me.uctRole.usrAdvanced = ""
        Me.uctRole.usrAllowColumnSort = True
        Me.uctRole.usrAllowMultiSelect = False
        Me.uctRole.usrAllowRowDrag = True
        Me.uctRole.usrColHeaderHeight = 40
        Me.uctRole.usrColWidthIsPercentage = False
        Me.uctRole.usrFrozenColumnCount = 1
        Me.uctRole.usrIncludeCommasInNumericValues = False
        Me.uctRole.usrRowHeaderWidth = 0
        Me.uctRole.usrRowHeight = 22
        Me.uctRole.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.uctRole.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'uctgrpProximityByDepartment
        '
        Me.uctgrpProximityByDepartment.Checked = False
        Me.uctgrpProximityByDepartment.Controls.Add(Me.uctDept)
        Me.uctgrpProximityByDepartment.HideContainer = False
        Me.uctgrpProximityByDepartment.Location = New System.Drawing.Point(3, 154)
        Me.uctgrpProximityByDepartment.Name = "uctgrpProximityByDepartment"
        Me.uctgrpProximityByDepartment.Size = New System.Drawing.Size(740, 210)
        Me.uctgrpProximityByDepartment.TabIndex = 4
        Me.uctgrpProximityByDepartment.Text = "By employee's department"
        '
        'uctDept
        '
        Me.uctDept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uctDept.AutoResizeColumns = False
        Me.uctDept.Location = New System.Drawing.Point(27, 23)
        Me.uctDept.Name = "uctDept"
        Me.uctDept.Size = New System.Drawing.Size(698, 171)
        Me.uctDept.TabIndex = 67
        Me.uctDept.usrAdvanced = ""
        Me.uctDept.usrAllowColumnSort = True
        Me.uctDept.usrAllowMultiSelect = False
        Me.uctDept.usrAllowRowDrag = True
        Me.uctDept.usrColHeaderHeight = 40
        Me.uctDept.usrColWidthIsPercentage = False
        Me.uctDept.usrFrozenColumnCount = 1
        Me.uctDept.usrIncludeCommasInNumericValues = False
        Me.uctDept.usrRowHeaderWidth = 0
        Me.uctDept.usrRowHeight = 22
        Me.uctDept.usrScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.uctDept.usrSelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'uctgrpProximityToSite
        '
        Me.uctgrpProximityToSite.Checked = True
        Me.uctgrpProximityToSite.Controls.Add(Me.btnClear)
        Me.uctgrpProximityToSite.Controls.Add(Me.btnLookupAddress)
        Me.uctgrpProximityToSite.Controls.Add(Me.lblAddress)
        Me.uctgrpProximityToSite.Controls.Add(Me.txtAddress)
        Me.uctgrpProximityToSite.HideContainer = False
        Me.uctgrpProximityToSite.Location = New System.Drawing.Point(3, 62)
        Me.uctgrpProximityToSite.Name = "uctgrpProximityToSite"
        Me.uctgrpProximityToSite.Size = New System.Drawing.Size(740, 86)
        Me.uctgrpProximityToSite.TabIndex = 2
        Me.uctgrpProximityToSite.Text = "Proximity to Site..."
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(477, 35)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(83, 23)
        Me.btnClear.TabIndex = 8
        Me.btnClear.Text = "Clear Site"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnLookupAddress
        '
        Me.btnLookupAddress.Location = New System.Drawing.Point(362, 35)
        Me.btnLookupAddress.Name = "btnLookupAddress"
        Me.btnLookupAddress.Size = New System.Drawing.Size(109, 23)
        Me.btnLookupAddress.TabIndex = 7
        Me.btnLookupAddress.Text = "Lookup Address"
        Me.btnLookupAddress.UseVisualStyleBackColor = True
        '
        'lblAddress
        '
        Me.lblAddress.AutoSize = True
        Me.lblAddress.Location = New System.Drawing.Point(24, 40)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.Size = New System.Drawing.Size(75, 13)
        Me.lblAddress.TabIndex = 6
        Me.lblAddress.Text = "Site Location:"
        '
        'txtAddress
        '
        Me.txtAddress.Enabled = False
        Me.txtAddress.Location = New System.Drawing.Point(105, 37)
        Me.txtAddress.Name = "txtAddress"
        Me.txtAddress.ReadOnly = True
        Me.txtAddress.Size = New System.Drawing.Size(241, 20)
        Me.txtAddress.TabIndex = 5
        '
        'frmMobileClockSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(769, 637)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlMain)
        Me.Name = "frmMobileClockSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Mobile Clock Settings..."
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.updProximityMeters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uctgrpProximityByRole.ResumeLayout(False)
        Me.uctgrpProximityByRole.PerformLayout()
        Me.uctgrpProximityByDepartment.ResumeLayout(False)
        Me.uctgrpProximityByDepartment.PerformLayout()
        Me.uctgrpProximityToSite.ResumeLayout(False)
        Me.uctgrpProximityToSite.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Protected WithEvents pnlMain As System.Windows.Forms.Panel
    Protected WithEvents uctgrpProximityToSite As WelroDex.uctGroupOption
    Protected WithEvents uctgrpProximityByRole As WelroDex.uctGroupOption
    Protected WithEvents uctgrpProximityByDepartment As WelroDex.uctGroupOption
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Protected WithEvents lblAddress As System.Windows.Forms.Label
    Protected WithEvents txtAddress As System.Windows.Forms.TextBox
    Protected WithEvents btnLookupAddress As System.Windows.Forms.Button
    Protected WithEvents uctRole As WelroDex.uctGrid
    Protected WithEvents uctDept As WelroDex.uctGrid
    Protected WithEvents lblDistanceMeters As System.Windows.Forms.Label
    Protected WithEvents updProximityMeters As System.Windows.Forms.NumericUpDown
    Protected WithEvents btnClear As System.Windows.Forms.Button
End Class
End Namespace
